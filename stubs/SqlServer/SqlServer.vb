' Stands in for SQL Server on this machine (for the back office's tests and start): a TDS 7.4 server that hands each statement to SQLite.

' Usage: SqlServer.exe PORT file1.sql file2.sql ...
' Runs the .sql files in order, then serves TDS on 127.0.0.1:PORT, one thread a connection,
' every statement run under one lock on one shared in-memory database (tables under the schema "dbo").
Module SqlServer
    ReadOnly Db As New SqliteConnection("Data Source=:memory:")

    Function Main(args As String()) As Integer
        Db.Open()
        ' In SQL Server, dbo is a schema inside one database; here it is a second in-memory SQLite
        ' database attached under that name, which lets [dbo].[Company] and dbo.Country resolve.
        Using cmd As New SqliteCommand("ATTACH ':memory:' AS dbo", Db)
            cmd.ExecuteNonQuery()
        End Using
        For Each f In args.Skip(1)
            Try
                Using cmd As New SqliteCommand(DropNPrefix(File.ReadAllText(f)), Db)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Console.Error.WriteLine(f & ": " & ex.Message)
                Return 1
            End Try
        Next
        Dim port = Integer.Parse(args(0))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim session As New Session(client)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ' Runs a batch of statements with its parameters; returns the reply's tokens.
    ' In an RPC (sp_executesql) the statements end with DONEINPROC, then RETURNSTATUS and DONEPROC.
    Function Execute(sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object)), inProc As Boolean) As Byte()
        Dim t As New TdsWriter
        Dim doneToken As Byte = If(inProc, &HFF, &HFD)
        Dim failed = False
        Dim dml = Regex.IsMatch(sql, "\b(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase)
        SyncLock Db
            Try
                Dim before = If(dml, TotalChanges(), 0)
                Dim sets = 0
                Using cmd As New SqliteCommand(DropNPrefix(sql), Db)
                    For Each p In params
                        cmd.Parameters.Add(New SqliteParameter(p.Key, ForSqlite(p.Value)))
                    Next
                    Using reader = cmd.ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then
                                t.ResultSet(reader, doneToken)
                                sets += 1
                            End If
                        Loop While reader.NextResult()
                    End Using
                End Using
                ' Rows changed by INSERT, UPDATE and DELETE; no count for other statements, as SQL Server does.
                If dml Then
                    t.Done(doneToken, TdsWriter.DoneMore Or TdsWriter.DoneCount, &HC5, TotalChanges() - before)
                ElseIf sets = 0 Then
                    t.Done(doneToken, TdsWriter.DoneMore, 0, 0)
                End If
            Catch ex As Exception
                t.Failure(ex.Message, doneToken)
                failed = True
            End Try
        End SyncLock
        If inProc Then
            t.U8(&H79)
            t.I32(0)
            t.Done(&HFE, If(failed, TdsWriter.DoneError, 0), 0, 0)
        End If
        t.EndMore()
        Return t.ToArray()
    End Function

    Function TotalChanges() As Long
        Using cmd As New SqliteCommand("SELECT total_changes()", Db)
            Return CLng(cmd.ExecuteScalar())
        End Using
    End Function

    Function ForSqlite(v As Object) As Object
        ' SQL Server keeps datetime and bit parameters typed; here they are passed to SQLite as
        ' text and as the integers 1 or 0.
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        Return v
    End Function

    ' The only rewrite: N'...' becomes '...'. Quoted text, [names] and -- comments are copied as they are.
    Function DropNPrefix(sql As String) As String
        Dim sb As New StringBuilder(sql.Length)
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            Dim j = -1
            If c = "'"c OrElse c = """"c Then
                j = sql.IndexOf(c, i + 1)
            ElseIf c = "["c Then
                j = sql.IndexOf("]"c, i + 1)
            ElseIf c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                j = sql.IndexOf(ControlChars.Lf, i)
            ElseIf (c = "N"c OrElse c = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c AndAlso
                   (i = 0 OrElse Not (Char.IsLetterOrDigit(sql(i - 1)) OrElse sql(i - 1) = "_"c)) Then
                i += 1
                Continue While
            Else
                sb.Append(c)
                i += 1
                Continue While
            End If
            If j < 0 Then j = sql.Length - 1
            sb.Append(sql, i, j - i + 1)
            i = j + 1
        End While
        Return sb.ToString()
    End Function
End Module

' One client connection: reads its messages, answers each in turn.
Class Session
    ReadOnly Client As TcpClient
    ReadOnly Net As NetworkStream
    Dim PacketSize As Integer = 4096

    Sub New(client As TcpClient)
        Me.Client = client
        Net = client.GetStream()
    End Sub

    Sub Run()
        Try
            Dim type As Byte
            Dim msg As Byte() = Nothing
            While ReadMessage(type, msg)
                Dim reply As Byte()
                Try
                    reply = Answer(type, msg)
                Catch ex As Exception
                    reply = Failure(ex.Message)
                End Try
                Send(reply)
                If type = &H10 Then PacketSize = BitConverter.ToInt32(msg, 8)
            End While
        Catch ex As IOException
        Finally
            Client.Close()
        End Try
    End Sub

    Function Answer(type As Byte, msg As Byte()) As Byte()
        Dim r As New TdsReader(msg)
        Select Case type
            Case &H12 : Return PreLoginReply()
            Case &H10 : Return LoginReply(msg)
            Case 1
                r.SkipHeaders()
                Return Execute(r.Chars(r.Left \ 2), Enumerable.Empty(Of KeyValuePair(Of String, Object)), False)
            Case 3 : Return Rpc(r)
        End Select
        ' SQL Server also answers attention (cancel) and transaction manager requests; here every
        ' other message type gets only an error reply.
        Return Failure("request type " & type & " is not served")
    End Function

    Function PreLoginReply() As Byte()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
        Dim data As Byte()() = {New Byte() {12, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim t As New TdsWriter
        Dim offset = data.Length * 5 + 1
        For i = 0 To data.Length - 1
            t.U8(i)
            t.U8(offset >> 8) : t.U8(offset And 255)
            t.U8(0) : t.U8(data(i).Length)
            offset += data(i).Length
        Next
        t.U8(&HFF)
        For Each d In data
            t.Bytes(d)
        Next
        Return t.ToArray()
    End Function

    ' Any user and password: database, collation, LOGINACK (TDS 7.4), packet size, DONE.
    Function LoginReply(msg As Byte()) As Byte()
        Dim r As New TdsReader(msg) With {.Pos = BitConverter.ToUInt16(msg, 68)}
        Dim database = r.Chars(BitConverter.ToUInt16(msg, 70))
        If database = "" Then database = "master"
        Dim t As New TdsWriter
        t.EnvChange(1, database, "master")
        t.Token(&HE3, New Byte() {7, 5, 9, 4, &HD0, 0, &H34, 0})
        Dim ack As New TdsWriter
        ack.U8(1)
        ack.Bytes(New Byte() {&H74, 0, 0, 4})
        ack.BVarChar("SqlServer stand-in")
        ack.Bytes(New Byte() {12, 0, 7, &HD0})
        t.Token(&HAD, ack.ToArray())
        t.EnvChange(4, BitConverter.ToInt32(msg, 8).ToString(), "4096")
        t.Done(&HFD, 0, 0, 0)
        Return t.ToArray()
    End Function

    ' sp_executesql, called by its id (10): @stmt, @params, then the named values.
    Function Rpc(r As TdsReader) As Byte()
        r.SkipHeaders()
        ' SQL Server also runs a procedure named in the request; this stub takes only the numbered
        ' form.
        If r.U16() <> &HFFFF Then Return Failure("a procedure called by name is not served")
        Dim proc = r.U16()
        r.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.Left > 0
            Dim name = r.Chars(r.U8())
            r.U8()
            values.Add(New KeyValuePair(Of String, Object)(name, r.Value()))
        End While
        ' SQL Server also serves other numbered system procedures, such as sp_prepare and
        ' sp_execute; here every id except 10 fails, after its parameters have been read.
        If proc <> 10 Then
            Return Failure("procedure " & proc & " is not served")
        End If
        Return Execute(CStr(values(0).Value), values.Skip(2), True)
    End Function

    Function Failure(message As String) As Byte()
        Dim t As New TdsWriter
        t.Failure(message, &HFD)
        t.EndMore()
        Return t.ToArray()
    End Function

    Function ReadMessage(ByRef type As Byte, ByRef msg As Byte()) As Boolean
        Dim all As New MemoryStream
        Dim head(7) As Byte
        Do
            If Not ReadFull(head) Then Return False
            type = head(0)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            If Not ReadFull(body) Then Return False
            all.Write(body, 0, body.Length)
        Loop Until (head(1) And 1) = 1
        msg = all.ToArray()
        Return True
    End Function

    Function ReadFull(buf As Byte()) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = Net.Read(buf, got, buf.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ' Sends a reply as tabular-result packets of at most PacketSize bytes.
    Sub Send(data As Byte())
        Dim out As New MemoryStream
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n = data.Length
            Dim head As Byte() = {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0}
            out.Write(head, 0, 8)
            out.Write(data, pos, n)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
        Net.Write(out.GetBuffer(), 0, CInt(out.Length))
    End Sub
End Class
