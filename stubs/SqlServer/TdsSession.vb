' Stand-in for SQL Server: one TDS client connection, whose requests are handed to one MariaDB session.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports MySqlConnector

Class TdsSession
    Shared ReadOnly Property MariaHost As String = If(Environment.GetEnvironmentVariable("MARIADB_HOST"), "127.0.0.1")
    Shared ReadOnly Property MariaPort As String = If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3307")
    ' SQL_Latin1_General_CP1_CI_AS: the client encodes Char/VarChar parameters in code page 1252.
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Shared ReadOnly BaseDate As New DateTime(1900, 1, 1)

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private db As MySqlConnection
    Private packetSize As Integer = 4096

    Sub New(client As TcpClient)
        Me.client = client
        stream = client.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Byte
                Dim data = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                Dim out As New TokenWriter()
                Select Case type
                    Case &H12 : PreLogin(out)
                    Case &H10
                        If Not Login(data, out) Then Send(out) : Exit Do
                    Case 1, 3
                        ' RESETCONNECTION(SKIPTRAN): a pooled connection was reused; clear the session's user variables
                        If (status And &H18) <> 0 Then db.ResetConnectionAsync().GetAwaiter().GetResult()
                        If type = 1 Then
                            Dim text = Encoding.Unicode.GetString(data, HeadersLength(data), data.Length - HeadersLength(data))
                            Execute(SqlText.Rewrite(text), New List(Of KeyValuePair(Of String, Object)), False, out)
                        Else
                            Rpc(data, out)
                        End If
                    ' Each request runs to completion before the next message is read, so an
                    ' attention arrives after the reply and cancels nothing, unlike SQL Server,
                    ' which stops the running request.
                    Case 6 : out.Done(&HFD, &H20, 0, 0) ' attention acknowledged
                    Case Else
                        out.ErrorToken(50000, 16, "Request type " & type & " is not supported by the stand-in")
                        out.Done(&HFD, 2, 0, 0)
                End Select
                Send(out)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Console.Error.WriteLine("session ended: " & ex.ToString())
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim data As New MemoryStream()
        Dim header(7) As Byte
        Dim first = True
        Do
            If Not ReadFull(header) Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim body((header(2) * 256 + header(3)) - 8 - 1) As Byte
            If Not ReadFull(body) Then Return Nothing
            data.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Return data.ToArray()
        Loop
    End Function

    Private Function ReadFull(buffer As Byte()) As Boolean
        Dim got = 0
        While got < buffer.Length
            Dim n = stream.Read(buffer, got, buffer.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ' Sends a reply (packet type 4) split into packets of the negotiated size.
    Private Sub Send(out As TokenWriter)
        Dim data = out.ToArray()
        Dim pos = 0, packetId = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 51, CByte(packetId And &HFF), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, pos, n)
            pos += n : packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    ' ---- pre-login and login ----

    Private Sub PreLogin(out As TokenWriter)
        ' options: VERSION (6 bytes), ENCRYPTION = NOT_SUP, INSTOPT = 0, THREADID (none), MARS = off
        Dim options As Byte()() = {New Byte() {11, 0, 12, 56, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            out.U8(CByte(i)) : out.U8(CByte(offset >> 8)) : out.U8(CByte(offset And &HFF))
            out.U8(0) : out.U8(CByte(options(i).Length))
            offset += options(i).Length
        Next
        out.U8(&HFF)
        For Each o In options : out.Bytes(o) : Next
    End Sub

    Private Function Login(data As Byte(), out As TokenWriter) As Boolean
        Dim tdsVersion = BitConverter.ToUInt32(data, 4)
        packetSize = BitConverter.ToInt32(data, 8)
        ' The credentials and database are handed to MariaDB, which checks them; an
        ' integrated-security login carries no user name, and an empty database field selects no
        ' database, where SQL Server would use the login's default.
        Dim user = LoginField(data, 40, False), password = LoginField(data, 44, True), database = LoginField(data, 68, False)
        Dim cs As New MySqlConnectionStringBuilder With {
            .Server = MariaHost, .Port = CUInt(MariaPort), .UserID = user, .Password = password, .Database = database,
            .AllowUserVariables = True, .CharacterSet = "utf8mb4", .Pooling = False}
        db = New MySqlConnection(cs.ConnectionString)
        Try
            db.Open()
        Catch ex As Exception
            out.ErrorToken(18456, 14, ex.Message)
            out.Done(&HFD, 2, 0, 0)
            Return False
        End Try
        out.EnvChange(1, database, "master")
        out.U8(&HE3) : out.U16(8) : out.U8(7) : out.U8(5) : out.Bytes(Collation) : out.U8(0)
        Dim prog = "Microsoft SQL Server"
        out.U8(&HAD) : out.U16(CUShort(1 + 4 + 1 + prog.Length * 2 + 4)) : out.U8(1)
        ' The client's own TDS version is returned as the agreed one, turned from LOGIN7's
        ' little-endian order into LOGINACK's big-endian, while SQL Server may answer with a lower
        ' version.
        out.U8(CByte(tdsVersion >> 24)) : out.U8(CByte((tdsVersion >> 16) And &HFF)) : out.U8(CByte((tdsVersion >> 8) And &HFF)) : out.U8(CByte(tdsVersion And &HFF))
        out.BStr(prog) : out.Bytes({11, 0, 12, 56})
        out.EnvChange(4, packetSize.ToString(CultureInfo.InvariantCulture), packetSize.ToString(CultureInfo.InvariantCulture))
        out.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Private Shared Function LoginField(data As Byte(), at As Integer, isPassword As Boolean) As String
        Dim offset = BitConverter.ToUInt16(data, at), chars = BitConverter.ToUInt16(data, at + 2)
        Dim bytes(chars * 2 - 1) As Byte
        Array.Copy(data, offset, bytes, 0, bytes.Length)
        If isPassword Then
            For i = 0 To bytes.Length - 1
                Dim b = bytes(i) Xor &HA5
                bytes(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
            Next
        End If
        Return Encoding.Unicode.GetString(bytes)
    End Function

    ' ---- requests ----

    Private Shared Function HeadersLength(data As Byte()) As Integer
        ' Assumes the ALL_HEADERS block that TDS 7.2 and later clients send before a batch or RPC;
        ' a client on an older version sends none, which SQL Server accepts.
        Return CInt(BitConverter.ToUInt32(data, 0)) ' ALL_HEADERS total length
    End Function

    Private Sub Rpc(data As Byte(), out As TokenWriter)
        Dim r As New TdsReader(data, HeadersLength(data))
        Dim nameLength = r.U16()
        Dim procName = If(nameLength = &HFFFF, "#" & r.U16(), r.Chars(nameLength))
        r.U16() ' option flags
        Dim params As New List(Of KeyValuePair(Of String, Object))
        While r.Pos < data.Length AndAlso data(r.Pos) <> &H80 AndAlso data(r.Pos) <> &HFF
            Dim name = r.Chars(r.U8()).Trim()
            r.U8() ' status flags (output parameters are not used)
            params.Add(New KeyValuePair(Of String, Object)(If(name.StartsWith("@"), name, "@" & name), r.Value()))
        End While
        If procName = "#10" OrElse procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim text = CStr(params(0).Value)
            ' The statement text and the parameter-declaration string are skipped, so the declared
            ' types play no part and each value keeps the type it was sent with.
            params = params.Skip(Math.Min(2, params.Count)).ToList()
            Execute(SqlText.Rewrite(text), params, True, out)
        Else
            ' The procedure gets no arguments; each parameter, such as @id, becomes a session
            ' variable that is set before the CALL and cleared after it, so a MariaDB procedure
            ' must read @id, whereas SQL Server binds parameters to arguments by name.
            Execute("CALL " & procName & "()", params, True, out)
        End If
    End Sub

    ' Runs one statement with its parameters as user variables; every result set goes back.
    Private Sub Execute(sql As String, params As List(Of KeyValuePair(Of String, Object)), inProc As Boolean, out As TokenWriter)
        Dim status As UShort = 0
        Try
            If params.Count > 0 Then SetVariables(params, True)
            Using cmd As New MySqlCommand(sql, db), reader = cmd.ExecuteReader()
                Do
                    ' Statements without columns send no DONE carrying a row count, so the client
                    ' sees no rows-affected number, while SQL Server reports one per statement.
                    If reader.FieldCount > 0 Then WriteResult(reader, out, CByte(If(inProc, &HFF, &HFD)))
                Loop While reader.NextResult()
            End Using
        Catch ex As Exception
            ' Error numbers are MariaDB's, so client code that tests for SQL Server error numbers
            ' will not find them.
            Dim number = If(TypeOf ex Is MySqlException, CType(ex, MySqlException).Number, 50000)
            Console.Error.WriteLine("error " & number & ": " & ex.Message & " [" & sql & "]")
            out.ErrorToken(number, 16, ex.Message)
            status = 2
        Finally
            Try
                If params.Count > 0 Then SetVariables(params, False)
            Catch ex As Exception
                Console.Error.WriteLine("clearing variables: " & ex.Message)
            End Try
        End Try
        out.Done(CByte(If(inProc, &HFE, &HFD)), status, 0, 0)
    End Sub

    Private Sub SetVariables(params As List(Of KeyValuePair(Of String, Object)), assign As Boolean)
        Using cmd As New MySqlCommand() With {.Connection = db}
            Dim parts As New List(Of String)
            For i = 0 To params.Count - 1
                parts.Add(params(i).Key & " = " & If(assign, "@tds_p" & i, "NULL"))
                If assign Then cmd.Parameters.AddWithValue("@tds_p" & i, params(i).Value)
            Next
            cmd.CommandText = "SET " & String.Join(", ", parts)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' ---- results ----

    Private Enum Kind
        Bit
        Int4
        Int8
        Dec
        Float
        DateTime
        NVarChar
        NVarCharMax
    End Enum

    Private Shared Sub WriteResult(reader As MySqlDataReader, out As TokenWriter, doneToken As Byte)
        Dim n = reader.FieldCount
        Dim schema = reader.GetColumnSchema()
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(n - 1) As Object
            reader.GetValues(values)
            For i = 0 To n - 1
                ' Byte-array values are decoded as UTF-8 and sent as text, whereas SQL Server
                ' returns binary columns as binary.
                If TypeOf values(i) Is Byte() Then values(i) = Encoding.UTF8.GetString(CType(values(i), Byte()))
            Next
            rows.Add(values)
        End While
        Dim kinds(n - 1) As Kind, scales(n - 1) As Integer
        out.U8(&H81) : out.U16(CUShort(n))
        For i = 0 To n - 1
            out.U32(0) : out.U16(1) ' user type, flags: nullable
            Dim t = reader.GetFieldType(i)
            If t Is GetType(Boolean) OrElse (schema(i).DataTypeName = "BIT" AndAlso schema(i).ColumnSize = 1) Then
                kinds(i) = Kind.Bit : out.U8(&H68) : out.U8(1)
            ElseIf t Is GetType(SByte) OrElse t Is GetType(Byte) OrElse t Is GetType(Short) OrElse t Is GetType(UShort) OrElse t Is GetType(Integer) Then
                kinds(i) = Kind.Int4 : out.U8(&H26) : out.U8(4)
            ElseIf t Is GetType(Long) OrElse t Is GetType(UInteger) OrElse t Is GetType(ULong) Then
                kinds(i) = Kind.Int8 : out.U8(&H26) : out.U8(8)
            ElseIf t Is GetType(Decimal) Then
                Dim precision = Math.Min(Math.Max(If(schema(i).NumericPrecision, 38), 1), 38)
                scales(i) = Math.Min(Math.Min(If(schema(i).NumericScale, 0), precision), 28)
                For Each row In rows ' the client reads the value as a 96-bit System.Decimal at this scale
                    ' The scale is lowered until every value fits System.Decimal: for
                    ' DECIMAL(38,10) holding 1e20, about 7.9e28 / 10^10 is too small, so the scale
                    ' drops to 8, and the client sees fewer decimals than the column declares.
                    While row(i) IsNot DBNull.Value AndAlso scales(i) > 0 AndAlso Math.Abs(CDec(row(i))) >= Decimal.MaxValue / CDec(10 ^ scales(i))
                        scales(i) -= 1
                    End While
                Next
                kinds(i) = Kind.Dec : out.U8(&H6A) : out.U8(17) : out.U8(CByte(precision)) : out.U8(CByte(scales(i)))
            ElseIf t Is GetType(Double) OrElse t Is GetType(Single) Then
                kinds(i) = Kind.Float : out.U8(&H6D) : out.U8(8)
            ElseIf t Is GetType(Date) Then
                kinds(i) = Kind.DateTime : out.U8(&H6F) : out.U8(8)
            Else
                Dim size = Math.Max(If(schema(i).ColumnSize, 1), 1)
                For Each row In rows
                    If row(i) IsNot DBNull.Value Then size = Math.Max(size, Text(row(i)).Length)
                Next
                ' Every remaining type, char and varchar included, goes out as nvarchar, and as
                ' nvarchar(max) above 4000 characters.
                kinds(i) = If(size > 4000, Kind.NVarCharMax, Kind.NVarChar)
                out.U8(&HE7) : out.U16(CUShort(If(size > 4000, &HFFFF, size * 2))) : out.Bytes(Collation)
            End If
            out.BStr(Left(reader.GetName(i), 255))
        Next
        For Each row In rows
            out.U8(&HD1)
            For i = 0 To n - 1
                WriteValue(out, kinds(i), scales(i), row(i))
            Next
        Next
        out.Done(doneToken, &H11, &HC1, rows.Count) ' more, count
    End Sub

    Private Shared Sub WriteValue(out As TokenWriter, k As Kind, scale As Integer, v As Object)
        Dim isNull = v Is DBNull.Value OrElse v Is Nothing
        Select Case k
            Case Kind.NVarChar
                If isNull Then out.U16(&HFFFF) Else out.U16(CUShort(Text(v).Length * 2)) : out.Bytes(Encoding.Unicode.GetBytes(Text(v)))
            Case Kind.NVarCharMax
                If isNull Then
                    out.U64(ULong.MaxValue)
                Else
                    Dim bytes = Encoding.Unicode.GetBytes(Text(v))
                    out.U64(CULng(bytes.Length))
                    If bytes.Length > 0 Then out.U32(CUInt(bytes.Length)) : out.Bytes(bytes)
                    out.U32(0)
                End If
            Case Else
                If isNull Then out.U8(0) : Return
                Select Case k
                    Case Kind.Bit : out.U8(1) : out.U8(CByte(If(Convert.ToBoolean(v), 1, 0)))
                    Case Kind.Int4 : out.U8(4) : out.Bytes(BitConverter.GetBytes(Convert.ToInt32(v)))
                    Case Kind.Int8 : out.U8(8) : out.Bytes(BitConverter.GetBytes(Convert.ToInt64(v)))
                    Case Kind.Float : out.U8(8) : out.Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
                    Case Kind.DateTime
                        Dim d = CDate(v)
                        Dim days = (d.Date - BaseDate).Days
                        Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks / 10000000.0 * 300))
                        If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                        out.U8(8) : out.Bytes(BitConverter.GetBytes(days)) : out.U32(CUInt(ticks))
                    Case Kind.Dec
                        Dim d = CDec(v)
                        Dim bits = Decimal.GetBits(Decimal.Round(d, Math.Min(scale, 28)))
                        Dim magnitude = (New BigInteger(CUInt(bits(2))) << 64) + (New BigInteger(CUInt(bits(1))) << 32) + New BigInteger(CUInt(bits(0)))
                        magnitude *= BigInteger.Pow(10, scale - ((bits(3) >> 16) And &HFF))
                        Dim mag(15) As Byte
                        Dim raw = magnitude.ToByteArray()
                        Array.Copy(raw, mag, Math.Min(raw.Length, 16))
                        out.U8(17) : out.U8(CByte(If(d < 0, 0, 1))) : out.Bytes(mag)
                End Select
        End Select
    End Sub

    Private Shared Function Text(v As Object) As String
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Class

' Reads RPC parameters.
Class TdsReader
    Private ReadOnly data As Byte()
    Public Pos As Integer
    Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Sub New(data As Byte(), pos As Integer)
        Me.data = data : Me.Pos = pos
    End Sub

    Function U8() As Byte
        Pos += 1 : Return data(Pos - 1)
    End Function
    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(data, Pos - 2)
    End Function
    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(data, Pos - 4)
    End Function
    Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(data, Pos, b, 0, n) : Pos += n
        Return b
    End Function
    Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(n * 2))
    End Function

    ' Reads a parameter's TYPE_INFO and value into a .NET value (DBNull for NULL).
    Function Value() As Object
        Dim type = U8()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F ' INTN, BITN, FLTN, MONEYN, DATETIMN
                U8()
                Dim n = U8()
                If n = 0 Then Return DBNull.Value
                Dim b = Bytes(n)
                Select Case type
                    Case &H26
                        If n = 8 Then Return BitConverter.ToInt64(b, 0)
                        If n = 4 Then Return BitConverter.ToInt32(b, 0)
                        Return If(n = 2, CInt(BitConverter.ToInt16(b, 0)), CInt(b(0)))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 4, BitConverter.ToSingle(b, 0), BitConverter.ToDouble(b, 0))
                    Case &H6E
                        If n = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
                        Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
                    Case Else
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                U8() : U8()
                Dim scale = U8(), n = U8()
                If n = 0 Then Return DBNull.Value
                Dim positive = U8() = 1
                Dim m(11) As Byte
                Dim b = Bytes(n - 1)
                Array.Copy(b, m, Math.Min(12, b.Length))
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), Not positive, scale)
            Case &HAF, &HA7, &HEF, &HE7 ' BIGCHAR, BIGVARCHAR, NCHAR, NVARCHAR
                Dim maxLength = U16()
                Bytes(5) ' collation
                Dim raw As Byte()
                If maxLength = &HFFFF Then
                    raw = Plp()
                Else
                    Dim n = U16()
                    raw = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If raw Is Nothing Then Return DBNull.Value
                Return If(type = &HAF OrElse type = &HA7, Ansi, Encoding.Unicode).GetString(raw)
            Case &H63, &H23 ' NTEXT, TEXT
                I32() : Bytes(5)
                Dim n = I32()
                If n = -1 Then Return DBNull.Value
                Return If(type = &H23, Ansi, Encoding.Unicode).GetString(Bytes(n))
            Case Else
                ' An unsupported parameter type, such as date or varbinary, throws here; Run then
                ' ends the session and closes the connection, where SQL Server would accept the
                ' value.
                Throw New NotSupportedException("TDS parameter type 0x" & type.ToString("X2") & " is not supported by the stand-in")
        End Select
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(data, Pos) : Pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(Bytes(n), 0, n)
        Loop
    End Function
End Class

' Builds a reply's token stream.
Class TokenWriter
    Private ReadOnly ms As New MemoryStream()

    Sub U8(v As Byte)
        ms.WriteByte(v)
    End Sub
    Sub U16(v As UShort)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub U32(v As UInteger)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub U64(v As ULong)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub Bytes(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub
    Sub BStr(s As String)
        U8(CByte(s.Length)) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    Sub Done(token As Byte, status As UShort, curCmd As UShort, rows As Long)
        U8(token) : U16(status) : U16(curCmd) : U64(CULng(rows))
    End Sub

    Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        U8(&HE3) : U16(CUShort(3 + 2 * (newValue.Length + oldValue.Length))) : U8(type) : BStr(newValue) : BStr(oldValue)
    End Sub

    Sub ErrorToken(number As Integer, severity As Byte, message As String)
        message = Left(message, 4000)
        Dim server = "SqlServerStandIn"
        U8(&HAA) : U16(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        Bytes(BitConverter.GetBytes(number)) : U8(1) : U8(severity)
        U16(CUShort(message.Length)) : Bytes(Encoding.Unicode.GetBytes(message))
        BStr(server) : U8(0) : U32(1)
    End Sub
End Class
