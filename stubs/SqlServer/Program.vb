' A stand-in for SQL Server for the report viewer's tests and example. It speaks enough of
' TDS 7.4 (MS-TDS) for Mono's System.Data.SqlClient and hands every statement to SQLite
' through Microsoft.Data.Sqlite.
' Usage: SqlServer PORT DATABASE SQLITEFILE USER PASSWORD [SCRIPT.sql ...]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program
    Dim ServedDb, ConnStr, LoginUser, LoginPassword As String
    ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    ReadOnly Ucs2 As Encoding = Encoding.Unicode

    Sub Main(args As String())
        ServedDb = args(1) : ConnStr = "Data Source=" & args(2) : LoginUser = args(3) : LoginPassword = args(4)
        Using c As New SqliteConnection(ConnStr), cmd = c.CreateCommand()
            c.Open()
            For Each script In args.Skip(5)
                cmd.CommandText = File.ReadAllText(script) : cmd.ExecuteNonQuery()
            Next
        End Using
        Dim port = Integer.Parse(args(0))
        ' Listens only on the two loopback addresses, so, unlike SQL Server, it takes no
        ' connection from another machine.
        For Each ip In {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Dim l As New TcpListener(ip, port)
            Try
                l.Start()
            Catch ex As SocketException When ip Is IPAddress.IPv6Loopback
                Continue For ' no IPv6 on this machine
            End Try
            Call New Thread(Sub(o) AcceptLoop(o)).Start(l)
        Next
        Console.WriteLine("Listening on " & port)
        Console.Out.Flush()
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Sub AcceptLoop(l As TcpListener)
        Do
            Call New Thread(Sub(o) Serve(o)).Start(l.AcceptTcpClient())
        Loop
    End Sub

    ' One connection: read a client message, answer it, until the client goes away.
    Sub Serve(client As TcpClient)
        Using s = client.GetStream(), c As New SqliteConnection(ConnStr) ' the stream owns the socket
            c.Open()
            Dim ok = True
            Try
                Do
                    Dim type As Byte, msg = Receive(s, type)
                    Dim o As New MemoryStream(), w As New BinaryWriter(o, Ucs2)
                    Try
                        Select Case type
                            Case 18 ' PRELOGIN: VERSION, ENCRYPTION = not supported
                                w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                            Case 16 : ok = Login(msg, w)
                            Case 1 ' SQL batch: ALL_HEADERS, then the text
                                Dim skip = BitConverter.ToInt32(msg, 0)
                                Execute(c, Ucs2.GetString(msg, skip, msg.Length - skip), New Dictionary(Of String, Object), w)
                            Case 3 : Rpc(c, msg, w)
                            Case 6 : Done(w, &H20, 0) ' attention
                            Case Else : Throw New NotSupportedException("Unsupported TDS message type " & type)
                        End Select
                    Catch ex As Exception
                        ' Every failure, SQLite's own included, reaches the client as error 50000
                        ' with class 16, where SQL Server gives each error its own number and
                        ' severity.
                        Fail(w, 50000, 16, ex.Message) : Done(w, 2, 0)
                    End Try
                    Send(s, o)
                Loop While ok
            Catch ex As IOException ' the client closed the connection
            End Try
        End Using
    End Sub

    Function Receive(s As Stream, ByRef type As Byte) As Byte()
        Dim msg As New MemoryStream(), head(7) As Byte
        Do
            s.ReadExactly(head)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            s.ReadExactly(body)
            msg.Write(body) : type = head(0)
        Loop Until (head(1) And 1) = 1
        Return msg.ToArray()
    End Function

    ' Sends a reply as tabular-result packets of at most 4096 bytes.
    Sub Send(s As Stream, o As MemoryStream)
        Dim data = o.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(4088, data.Length - pos)
            s.Write(New Byte() {4, If(pos + n = data.Length, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0})
            s.Write(data, pos, n)
            pos += n : id += 1
        Loop While pos < data.Length
    End Sub

    Function Login(m As Byte(), w As BinaryWriter) As Boolean
        Dim Text = Function(at As Integer) Ucs2.GetString(m, BitConverter.ToUInt16(m, at), 2 * BitConverter.ToUInt16(m, at + 2))
        Dim p = BitConverter.ToUInt16(m, 44)
        For i = p To p + 2 * BitConverter.ToUInt16(m, 46) - 1 ' undo the password's obfuscation
            Dim b = m(i) Xor &HA5
            m(i) = ((b << 4) Or (b >> 4)) And 255
        Next
        Dim name = Text(40), db = Text(68)
        If name <> LoginUser OrElse Text(44) <> LoginPassword Then
            Fail(w, 18456, 14, $"Login failed for user '{name}'.") : Done(w, 2, 0) : Return False
        End If
        If db <> "" AndAlso Not db.Equals(ServedDb, StringComparison.OrdinalIgnoreCase) Then
            Fail(w, 4060, 11, $"Cannot open database ""{db}"" requested by the login. The login failed.")
            Done(w, 2, 0) : Return False
        End If
        Token(w, &HE3, {1}, BVar(ServedDb), BVar(ServedDb)) ' ENVCHANGE database
        Token(w, &HE3, {7, 5}, Collation, {0}) ' ENVCHANGE collation
        Token(w, &HAD, {1, &H74, 0, 0, 4}, BVar("SqlServer stand-in"), {16, 0, 0, 0}) ' LOGINACK
        Done(w, 0, 0)
        Return True
    End Function

    ' RPC: only sp_executesql (statement, declarations, then the named parameters).
    Sub Rpc(c As SqliteConnection, m As Byte(), w As BinaryWriter)
        Dim r As New BinaryReader(New MemoryStream(m), Ucs2)
        r.BaseStream.Position = r.ReadInt32() ' skip ALL_HEADERS
        Dim nameLen = r.ReadUInt16()
        Dim proc = If(nameLen = &HFFFF, CStr(r.ReadUInt16()), Ucs2.GetString(r.ReadBytes(2 * nameLen)))
        If proc <> "10" AndAlso Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("Only sp_executesql is supported, not " & proc)
        End If
        r.ReadUInt16() ' option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < m.Length
            Dim name = Ucs2.GetString(r.ReadBytes(2 * r.ReadByte()))
            r.ReadByte() ' status flags
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        ' The declarations in the second value are skipped, so each parameter keeps the type it
        ' was sent with, and SQL Server's check of the sent types against the declared ones does
        ' not happen here.
        Execute(c, values(0).Value, values.Skip(2).ToDictionary(Function(v) v.Key, Function(v) v.Value), w)
    End Sub

    Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26 : r.ReadByte() : Return ReadInt(r, r.ReadByte()) ' INTN
            Case &H38 : Return ReadInt(r, 4) ' INT4
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim max = r.ReadUInt16(), enc = If(type > &HE0, Ucs2, Encoding.Latin1)
                r.ReadBytes(5) ' collation
                If max <> &HFFFF Then
                    Dim len = r.ReadUInt16()
                    Return If(len = &HFFFF, Nothing, enc.GetString(r.ReadBytes(len)))
                End If
                If r.ReadUInt64() = UInt64.MaxValue Then Return Nothing ' PLP NULL
                Dim data As New MemoryStream()
                Do
                    Dim chunk = r.ReadInt32()
                    If chunk = 0 Then Return enc.GetString(data.ToArray())
                    data.Write(r.ReadBytes(chunk))
                Loop
        End Select
        ' Parameters of any type other than integers and character strings, such as dates or
        ' decimals, are refused here, though SQL Server accepts them.
        Throw New NotSupportedException("Unsupported parameter type 0x" & type.ToString("X2"))
    End Function

    Function ReadInt(r As BinaryReader, size As Integer) As Object
        Select Case size
            Case 0 : Return Nothing
            Case 1 : Return r.ReadByte()
            Case 2 : Return r.ReadInt16()
            Case 4 : Return r.ReadInt32()
        End Select
        Return r.ReadInt64()
    End Function

    ' Runs a statement on SQLite and writes its result sets, then the final DONE.
    Sub Execute(c As SqliteConnection, sql As String, ps As Dictionary(Of String, Object), w As BinaryWriter)
        Using cmd = c.CreateCommand()
            ' The text goes to SQLite unchanged, with no translation of T-SQL, so syntax that only
            ' SQL Server knows fails and comes back as the 50000 error.
            cmd.CommandText = sql
            For Each p In ps
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
            Using r = cmd.ExecuteReader()
                Do
                    If r.FieldCount > 0 Then SendRows(r, w)
                Loop While r.NextResult()
                Done(w, &H10, Math.Max(r.RecordsAffected, 0))
            End Using
        End Using
    End Sub

    ' Columns are int when every value is an Int32, else nvarchar.
    Sub SendRows(r As SqliteDataReader, w As BinaryWriter)
        Dim n = r.FieldCount, rows As New List(Of Object()), ints(n - 1) As Boolean
        For i = 0 To n - 1
            ints(i) = r.GetDataTypeName(i).ToUpperInvariant().Contains("INT")
        Next
        While r.Read()
            Dim v(n - 1) As Object
            r.GetValues(v) : rows.Add(v)
        End While
        w.Write(CByte(&H81)) : w.Write(CUShort(n)) ' COLMETADATA
        For i = 0 To n - 1
            Dim k = i, vals = rows.Select(Function(x) x(k)).Where(Function(x) x IsNot DBNull.Value).ToList()
            ' Unlike SQL Server, which sends each column's declared type, the type here follows
            ' the values: a column holding 1, 2 and 3000000000 goes out as nvarchar, since
            ' 3000000000 is above Int32's maximum of 2147483647.
            If vals.Count > 0 Then ints(i) = vals.All(Function(x) TypeOf x Is Long AndAlso CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue)
            w.Write(0) : w.Write(1US) ' user type, flags (nullable)
            If ints(i) Then w.Write(New Byte() {&H26, 4}) Else w.Write(CByte(&HE7)) : w.Write(8000US) : w.Write(Collation)
            w.Write(BVar(r.GetName(i)))
        Next
        For Each row In rows
            w.Write(CByte(&HD1)) ' ROW
            For i = 0 To n - 1
                If ints(i) Then
                    If row(i) Is DBNull.Value Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(CInt(row(i)))
                ElseIf row(i) Is DBNull.Value Then
                    w.Write(&HFFFFUS)
                Else
                    Dim b = Ucs2.GetBytes(Convert.ToString(row(i), CultureInfo.InvariantCulture))
                    w.Write(CUShort(b.Length)) : w.Write(b)
                End If
            Next
        Next
        Done(w, &H11, rows.Count)
    End Sub

    Sub Done(w As BinaryWriter, status As Integer, count As Long)
        w.Write(CByte(&HFD)) : w.Write(CUShort(status)) : w.Write(0US) : w.Write(count)
    End Sub

    Sub Fail(w As BinaryWriter, number As Integer, cls As Byte, text As String) ' ERROR token
        Token(w, &HAA, BitConverter.GetBytes(number), {1, cls}, BitConverter.GetBytes(CUShort(text.Length)),
              Ucs2.GetBytes(text), BVar("SqlServer"), BVar(""), BitConverter.GetBytes(1))
    End Sub

    Sub Token(w As BinaryWriter, type As Byte, ParamArray parts As Byte()())
        w.Write(type) : w.Write(CUShort(parts.Sum(Function(p) p.Length)))
        For Each p In parts
            w.Write(p)
        Next
    End Sub

    Function BVar(s As String) As Byte() ' B_VARCHAR: char count, then UCS-2
        Return New Byte() {s.Length}.Concat(Ucs2.GetBytes(s)).ToArray()
    End Function
End Module
