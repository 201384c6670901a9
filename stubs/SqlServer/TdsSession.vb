' Stand-in for Microsoft SQL Server (TDS over SQLite) for a machine without SQL Server.
' One client connection speaking TDS 7.4 (MS-TDS): PRELOGIN, LOGIN7, SQL batch, RPC sp_executesql,
' transaction manager requests and attention; no TLS (ENCRYPT_NOT_SUP).
Class TdsSession
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x409, ignore case/kana/width, sort id 52 (code page 1252).
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private Shared ReadOnly BaseDate As New DateTime(1900, 1, 1)
    Private Shared lastSpid As Integer = 50

    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private ReadOnly outBuf As New MemoryStream()
    Private ReadOnly w As BinaryWriter
    Private ReadOnly spid As Integer = Interlocked.Increment(lastSpid)
    Private db As SqlBridge
    Private packetSize As Integer = 4096
    Private tranId As Long

    Sub New(c As TcpClient)
        client = c
        net = c.GetStream()
        w = New BinaryWriter(outBuf)
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Integer
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                Dim loggedIn = True
                Try
                    ' Only an open transaction is rolled back, and only for RESETCONNECTION
                    ' without SKIPTRAN. SQL Server's reset also drops the session's temporary
                    ' tables and restores its SET options, and none of that happens here.
                    If (status And &H18) <> 0 AndAlso db IsNot Nothing Then  ' RESETCONNECTION(SKIPTRAN)
                        If (status And 8) <> 0 Then db.Reset()
                        EnvChange(18, {}, {})
                    End If
                    Select Case type
                        Case 18 : PreLogin()
                        Case 16 : loggedIn = Login(msg)
                        Case 1 : Batch(msg)
                        Case 3 : Rpc(msg)
                        Case 14 : TransactionRequest(msg)
                        Case 6 : Done(&HFD, &H20, 0, 0)  ' attention acknowledged
                        Case Else : Throw New NotSupportedException("TDS packet type " & type)
                    End Select
                Catch ex As Exception When Not TypeOf ex Is IOException
                    outBuf.SetLength(0)
                    ErrorToken(50000, 16, ex.Message)
                    Done(&HFD, 2, 0, 0)
                End Try
                Send()
                If Not loggedIn Then Exit Do
            Loop
        Catch ex As Exception
            If Not TypeOf ex Is IOException AndAlso Not TypeOf ex Is ObjectDisposedException Then Console.Error.WriteLine(ex)
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    ' Reads one message, joining its packets up to the one with the EOM status bit.
    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim body As New MemoryStream(), hdr(7) As Byte, first = True
        Do
            If Not ReadFull(hdr) Then Return Nothing
            If first Then type = hdr(0) : status = hdr(1) : first = False
            Dim data(hdr(2) * 256 + hdr(3) - 9) As Byte
            If Not ReadFull(data) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (hdr(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFull(buf As Byte()) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = net.Read(buf, got, buf.Length - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ' Sends what was written to outBuf as tabular result packets (type 4) of at most packetSize bytes.
    Private Sub Send()
        Dim data = outBuf.ToArray(), pos = 0, id = 1
        outBuf.SetLength(0)
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim pkt(n + 7) As Byte
            pkt(0) = 4
            pkt(1) = If(pos + n >= data.Length, 1, 0)
            pkt(2) = (n + 8) >> 8 : pkt(3) = (n + 8) And 255
            pkt(4) = spid >> 8 : pkt(5) = spid And 255
            pkt(6) = id And 255
            Buffer.BlockCopy(data, pos, pkt, 8, n)
            net.Write(pkt, 0, pkt.Length)
            pos += n : id += 1
        Loop While pos < data.Length
    End Sub

    ' ---- token writing ----

    Private Sub U8(v As Integer)
        w.Write(CByte(v And 255))
    End Sub

    Private Sub U16(v As Integer)
        w.Write(CUShort(v And &HFFFF))
    End Sub

    Private Sub BVarChar(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        U8(s.Length) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ' Writes a USHORT length placeholder; EndLen fills in the number of bytes written after it.
    Private Function BeginLen() As Long
        U16(0)
        Return outBuf.Position
    End Function

    Private Sub EndLen(p As Long)
        Dim e = outBuf.Position
        outBuf.Position = p - 2 : U16(CInt(e - p)) : outBuf.Position = e
    End Sub

    ' ENVCHANGE; with chars the values are B_VARCHAR (length in characters), otherwise B_VARBYTE.
    Private Sub EnvChange(type As Integer, nv As Byte(), ov As Byte(), Optional chars As Boolean = False)
        U8(&HE3) : Dim p = BeginLen() : U8(type)
        U8(If(chars, nv.Length \ 2, nv.Length)) : w.Write(nv)
        U8(If(chars, ov.Length \ 2, ov.Length)) : w.Write(ov)
        EndLen(p)
    End Sub

    Private Sub ErrorToken(number As Integer, severity As Integer, message As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        U8(&HAA) : Dim p = BeginLen()
        w.Write(number) : U8(1) : U8(severity)
        U16(message.Length) : w.Write(Encoding.Unicode.GetBytes(message))
        BVarChar("SqlServerStandIn") : BVarChar("") : w.Write(1)
        EndLen(p)
    End Sub

    ' DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF). Status: 1 more, 2 error, 0x10 count, 0x20 attention.
    Private Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token) : U16(status) : U16(curCmd) : w.Write(count)
    End Sub

    ' ---- requests ----

    Private Sub PreLogin()
        Dim ids = {0, 1, 2, 4}  ' VERSION, ENCRYPTION, INSTOPT, MARS
        Dim values = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim off = ids.Length * 5 + 1
        For i = 0 To ids.Length - 1
            U8(ids(i)) : U8(off >> 8) : U8(off) : U8(0) : U8(values(i).Length)
            off += values(i).Length
        Next
        U8(&HFF)
        For Each v In values
            w.Write(v)
        Next
    End Sub

    Private Function Login(m As Byte()) As Boolean
        Dim user = LoginText(m, 40, False), password = LoginText(m, 44, True), database = LoginText(m, 68, False)
        ' User and password must match the command line exactly, case included; SQL Server
        ' compares login names by the server collation, which is case-insensitive under the
        ' collation this code announces.
        If user <> LoginUser OrElse password <> LoginPassword Then
            ErrorToken(18456, 14, "Login failed for user '" & user & "'.")
            Done(&HFD, 2, 0, 0)
            Return False
        End If
        db = New SqlBridge(DbFile)
        Dim size = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)))
        ' Any database name is accepted and echoed back, all on the one SQLite file; SQL Server
        ' refuses a login naming a database that does not exist, with error 4060.
        If database = "" Then database = "master"
        EnvChange(1, Encoding.Unicode.GetBytes(database), Encoding.Unicode.GetBytes("master"), True)
        EnvChange(7, Collation, {})
        EnvChange(4, Encoding.Unicode.GetBytes(size.ToString()), Encoding.Unicode.GetBytes(packetSize.ToString()), True)
        U8(&HAD) : Dim p = BeginLen()  ' LOGINACK: SQL_TSQL, TDS 7.4, program name and version
        U8(1) : w.Write(New Byte() {&H74, 0, 0, 4}) : BVarChar("Microsoft SQL Server") : w.Write(New Byte() {15, 0, 7, &HD0})
        EndLen(p)
        Done(&HFD, 0, 0, 0)
        packetSize = size
        Return True
    End Function

    ' A LOGIN7 string at the offset/length pair at position at; the password is nibble-swapped and XOR 0xA5.
    Private Shared Function LoginText(m As Byte(), at As Integer, isPassword As Boolean) As String
        Dim off = BitConverter.ToUInt16(m, at), n = BitConverter.ToUInt16(m, at + 2) * 2
        Dim b(n - 1) As Byte
        Array.Copy(m, off, b, 0, n)
        If isPassword Then
            For i = 0 To n - 1
                Dim x As Integer = b(i) Xor &HA5
                b(i) = ((x << 4) Or (x >> 4)) And 255
            Next
        End If
        Return Encoding.Unicode.GetString(b)
    End Function

    Private Sub Batch(m As Byte())
        Dim skip = BitConverter.ToInt32(m, 0)  ' ALL_HEADERS
        Respond(db.Run(Encoding.Unicode.GetString(m, skip, m.Length - skip), Nothing), False)
    End Sub

    Private Sub Rpc(m As Byte())
        Dim p = BitConverter.ToInt32(m, 0), proc As String
        Dim nameLen As Integer = BitConverter.ToUInt16(m, p)
        p += 2
        If nameLen = &HFFFF Then
            Dim id = BitConverter.ToUInt16(m, p)
            proc = If(id = 10, "sp_executesql", "procedure id " & id)
            p += 2
        Else
            proc = Encoding.Unicode.GetString(m, p, nameLen * 2)
            p += nameLen * 2
        End If
        p += 2  ' option flags
        Dim params As New List(Of KeyValuePair(Of String, Object))
        While p < m.Length AndAlso m(p) < &H80  ' a batch flag would start the next RPC: only one is served
            Dim name = Encoding.Unicode.GetString(m, p + 1, m(p) * 2)
            p += 2 + m(p) * 2  ' name and status flags
            params.Add(New KeyValuePair(Of String, Object)(name, ReadParam(m, p)))
        End While
        ' Only sp_executesql is run; SQL Server also serves sp_prepare, sp_execute and the other
        ' procedure ids, and named stored procedures.
        If Not proc.ToLowerInvariant().EndsWith("sp_executesql") OrElse params.Count = 0 Then
            ErrorToken(2812, 16, "Could not find stored procedure '" & proc & "'.")
            Done(&HFE, 2, 0, 0)
            Return
        End If
        Dim sql = CStr(params(0).Value)
        ' The declaration string is dropped, so each value keeps the type it was sent with and no
        ' output parameter is ever returned; SQL Server converts each value to the type declared
        ' there and sends output values back.
        params.RemoveRange(0, Math.Min(2, params.Count))  ' the statement and the parameter declarations
        Respond(db.Run(sql, params), True)
    End Sub

    ' Decodes one RPC parameter value (TYPE_INFO then value) into a value for SQLite.
    Private Shared Function ReadParam(m As Byte(), ByRef p As Integer) As Object
        Dim type = m(p)
        p += 1
        Select Case type
            Case &H26, &H68, &H6D, &H6F  ' INTN, BITN, FLTN, DATETIMN
                Dim n = m(p + 1)
                p += 2
                If n = 0 Then Return DBNull.Value
                Dim at = p
                p += n
                Select Case type
                    Case &H26 : Return If(n = 1, m(at), If(n = 2, BitConverter.ToInt16(m, at), If(n = 4, BitConverter.ToInt32(m, at), BitConverter.ToInt64(m, at))))
                    Case &H68 : Return If(m(at) <> 0, 1L, 0L)
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(m, at)), BitConverter.ToDouble(m, at))
                    Case Else
                        Dim d As DateTime
                        If n = 4 Then
                            d = BaseDate.AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2))
                        Else
                            d = BaseDate.AddDays(BitConverter.ToInt32(m, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, at + 4) / 0.3))
                        End If
                        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
                End Select
            Case &HA7, &HAF, &HE7, &HEF  ' BIGVARCHAR, BIGCHAR, NVARCHAR, NCHAR
                Dim max As Integer = BitConverter.ToUInt16(m, p)
                p += 7  ' max length and collation
                Dim data As Byte()
                If max = &HFFFF Then
                    data = ReadPlp(m, p)
                Else
                    Dim n As Integer = BitConverter.ToUInt16(m, p)
                    p += 2
                    data = Slice(m, p, If(n = &HFFFF, -1, n))
                End If
                Return Text(data, type >= &HE7)
            Case &H23, &H63  ' TEXT, NTEXT
                p += 9  ' max length and collation
                Dim n = BitConverter.ToInt32(m, p)
                p += 4
                Return Text(Slice(m, p, n), type = &H63)
            Case Else
                ' Types such as decimal, uniqueidentifier, date, datetime2 and varbinary end the
                ' request with this error, where SQL Server takes them.
                Throw New NotSupportedException("parameter type 0x" & Hex(type) & " is not supported")
        End Select
    End Function

    Private Shared Function Slice(m As Byte(), ByRef p As Integer, n As Integer) As Byte()
        If n < 0 Then Return Nothing
        Dim b(n - 1) As Byte
        Array.Copy(m, p, b, 0, n)
        p += n
        Return b
    End Function

    ' PLP value: ULONGLONG total length (all ones for NULL), then chunks with ULONG lengths, ending with 0.
    Private Shared Function ReadPlp(m As Byte(), ByRef p As Integer) As Byte()
        Dim total = BitConverter.ToInt64(m, p)
        p += 8
        If total = -1 Then Return Nothing
        Dim s As New MemoryStream()
        Do
            Dim n = BitConverter.ToInt32(m, p)
            p += 4
            If n = 0 Then Return s.ToArray()
            s.Write(m, p, n)
            p += n
        Loop
    End Function

    Private Shared Function Text(data As Byte(), unicode As Boolean) As Object
        If data Is Nothing Then Return DBNull.Value
        Return If(unicode, Encoding.Unicode, Ansi).GetString(data)
    End Function

    Private Sub TransactionRequest(m As Byte())
        Dim request = BitConverter.ToUInt16(m, BitConverter.ToInt32(m, 0))
        Dim err As String, descriptor = BitConverter.GetBytes(tranId)
        Select Case request
            Case 5  ' TM_BEGIN_XACT
                err = db.BeginTran()
                If err Is Nothing Then
                    tranId += 1
                    EnvChange(8, BitConverter.GetBytes(tranId), {})
                End If
            Case 7, 8  ' TM_COMMIT_XACT, TM_ROLLBACK_XACT
                err = db.EndTran(request = 7)
                If err Is Nothing Then EnvChange(If(request = 7, 9, 10), {}, descriptor)
            Case Else
                err = "transaction manager request " & request & " is not supported"
        End Select
        If err IsNot Nothing Then ErrorToken(50000, 16, err)
        Done(&HFD, If(err Is Nothing, 0, 2), 0, 0)
    End Sub

    ' ---- results ----

    ' Writes a statement's outcome; for an RPC as DONEINPROC, RETURNSTATUS and DONEPROC.
    Private Sub Respond(r As SqlResult, rpc As Boolean)
        Dim token = If(rpc, &HFF, &HFD), more = If(rpc, 1, 0)
        If r.ErrorText IsNot Nothing Then
            ErrorToken(r.ErrorNumber, 16, r.ErrorText)
            Done(token, more Or 2, 0, 0)
        ElseIf r.Names IsNot Nothing Then
            WriteResultSet(r)
            Done(token, more Or &H10, &HC1, r.Rows.Count)  ' curCmd SELECT
        Else
            Done(token, more Or If(r.Affected >= 0, &H10, 0), &HC5, Math.Max(r.Affected, 0))
        End If
        If rpc Then
            U8(&H79) : w.Write(If(r.ErrorText Is Nothing, 0, 1))  ' RETURNSTATUS
            Done(&HFE, If(r.ErrorText Is Nothing, 0, 2), &HE0, 0)
        End If
    End Sub

    ' Column kinds: b bit, 1/2/4/8 integer sizes, f float, d datetime, s nvarchar(max).
    Private Shared Function Kind(v As Object) As Char
        Select Case Type.GetTypeCode(v.GetType())
            Case TypeCode.Boolean : Return "b"c
            Case TypeCode.Byte : Return "1"c
            Case TypeCode.SByte, TypeCode.Int16 : Return "2"c
            Case TypeCode.UInt16, TypeCode.Int32 : Return "4"c
            Case TypeCode.UInt32, TypeCode.Int64 : Return "8"c
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return "f"c
            Case TypeCode.DateTime : Return "d"c
            Case Else : Return "s"c
        End Select
    End Function

    Private Sub WriteResultSet(r As SqlResult)
        ' Column types are guessed from the returned values rather than from the declared columns,
        ' and every column is flagged nullable. A column with only NULLs, or with values of mixed
        ' kinds, goes out as nvarchar(max). SQL Server reports each column's declared type and
        ' nullability, so a client's field types can differ here.
        Dim n = r.Names.Length, kinds(n - 1) As Char
        For c = 0 To n - 1
            kinds(c) = "?"c
            For Each row In r.Rows
                If row(c) Is Nothing OrElse TypeOf row(c) Is DBNull Then Continue For
                Dim k = Kind(row(c))
                kinds(c) = If(kinds(c) = "?"c OrElse kinds(c) = k, k, "s"c)
            Next
        Next
        U8(&H81) : U16(n)  ' COLMETADATA
        For c = 0 To n - 1
            w.Write(0) : U16(1)  ' user type, flags: nullable
            Select Case kinds(c)
                Case "b"c : U8(&H68) : U8(1)
                Case "1"c, "2"c, "4"c, "8"c : U8(&H26) : U8(AscW(kinds(c)) - 48)
                Case "f"c : U8(&H6D) : U8(8)
                Case "d"c : U8(&H6F) : U8(8)
                Case Else : kinds(c) = "s"c : U8(&HE7) : U16(&HFFFF) : w.Write(Collation)
            End Select
            BVarChar(r.Names(c))
        Next
        For Each row In r.Rows
            U8(&HD1)  ' ROW
            For c = 0 To n - 1
                WriteValue(kinds(c), row(c))
            Next
        Next
    End Sub

    Private Sub WriteValue(kind As Char, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            If kind = "s"c Then w.Write(-1L) Else U8(0)
            Return
        End If
        Select Case kind
            Case "b"c : U8(1) : U8(If(CBool(v), 1, 0))
            Case "1"c : U8(1) : U8(CInt(v))
            Case "2"c : U8(2) : w.Write(CShort(v))
            Case "4"c : U8(4) : w.Write(CInt(v))
            Case "8"c : U8(8) : w.Write(CLng(v))
            Case "f"c : U8(8) : w.Write(CDbl(v))
            Case "d"c
                Dim d = CDate(v)
                U8(8) : w.Write((d.Date - BaseDate).Days)
                w.Write(CInt(Math.Min(25919999, Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
            Case Else  ' PLP in one chunk
                Dim s = If(TypeOf v Is DateTime, CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff"), Convert.ToString(v, CultureInfo.InvariantCulture))
                Dim b = Encoding.Unicode.GetBytes(s)
                w.Write(CLng(b.Length))
                If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                w.Write(0)
        End Select
    End Sub
End Class
