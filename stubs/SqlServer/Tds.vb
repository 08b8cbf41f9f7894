' TDS encoding for the stand-in: tokens written, request values read, result columns typed.

Class TdsWriter
    ''' <summary>
    ''' Every failure goes out with error number 50000, the same fixed state, class and line, and
    ''' the machine name as server, with line breaks in the message turned into ": ". SQL Server
    ''' sends each error's own number, state, class and line.
    ''' </summary>
    Public Const DoneMore = 1, DoneError = 2, DoneCount = &H10
    ReadOnly Buf As New MemoryStream
    Dim LastDone As Long = -1

    Sub U8(v As Integer)
        Buf.WriteByte(CByte(v))
    End Sub

    Sub Bytes(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub

    Sub U16(v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v)))
    End Sub

    Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Sub BVarChar(s As String)
        U8(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Sub UsVarChar(s As String)
        U16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Sub Token(type As Byte, body As Byte())
        U8(type)
        U16(body.Length)
        Bytes(body)
    End Sub

    Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Dim b As New TdsWriter
        b.U8(type)
        b.BVarChar(newValue)
        b.BVarChar(oldValue)
        Token(&HE3, b.ToArray())
    End Sub

    Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        U8(token)
        LastDone = Buf.Position
        U16(status)
        U16(curCmd)
        I64(count)
    End Sub

    ' The last DONE of a reply goes without DONE_MORE.
    Sub EndMore()
        If LastDone >= 0 Then Buf.GetBuffer()(CInt(LastDone)) = Buf.GetBuffer()(CInt(LastDone)) And CByte(&HFE)
    End Sub

    Sub Failure(message As String, doneToken As Byte)
        Dim e As New TdsWriter
        e.I32(50000)
        e.U8(1)
        e.U8(16)
        e.UsVarChar(message.Replace(vbCrLf, ": "))
        e.BVarChar(Environment.MachineName)
        e.BVarChar("")
        e.I32(1)
        Token(&HAA, e.ToArray())
        Done(doneToken, DoneMore Or DoneError, 0, 0)
    End Sub

    ' COLMETADATA, the rows, DONE with the row count; all read before anything is written.
    Sub ResultSet(reader As SqliteDataReader, doneToken As Byte)
        Dim n = reader.FieldCount
        Dim cols(n - 1) As Column
        For i = 0 To n - 1
            cols(i) = Column.Declared(reader.GetDataTypeName(i))
        Next
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(n - 1) As Object
            reader.GetValues(row)
            rows.Add(row)
        End While
        Dim s As New TdsWriter
        s.U8(&H81)
        s.U16(n)
        For i = 0 To n - 1
            If cols(i) Is Nothing Then cols(i) = Column.Inferred(rows, i)
            s.I32(0)
            s.U16(1)
            cols(i).WriteInfo(s)
            s.BVarChar(reader.GetName(i))
        Next
        For Each row In rows
            s.U8(&HD1)
            For i = 0 To n - 1
                cols(i).WriteValue(s, row(i))
            Next
        Next
        Bytes(s.ToArray())
        Done(doneToken, DoneMore Or DoneCount, &HC1, rows.Count)
    End Sub

    Function ToArray() As Byte()
        Return Buf.ToArray()
    End Function
End Class

' A result column: INTN, BITN, DATETIMN or NVARCHAR.
Class Column
    Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Public Type As Byte, Size As Integer

    Sub New(type As Byte, size As Integer)
        Me.Type = type
        Me.Size = size
    End Sub

    ' From the declared type, e.g. "nvarchar(50)"; Nothing when none is declared.
    Shared Function Declared(decl As String) As Column
        Dim d = If(decl, "").Trim().ToLowerInvariant()
        Dim paren = d.IndexOf("("c)
        Dim name = If(paren < 0, d, d.Substring(0, paren)).Trim()
        Dim nums = If(paren < 0, New Integer() {},
            d.Substring(paren + 1).TrimEnd(")"c).Split(","c).Where(Function(x) x.Trim() <> "" AndAlso x.Trim().All(AddressOf Char.IsDigit)).Select(Function(x) Integer.Parse(x)).ToArray())
        Select Case name
            Case "" : Return Nothing
            Case "int", "integer" : Return New Column(&H26, 4)
            Case "bit", "boolean" : Return New Column(&H68, 1)
            Case "datetime" : Return New Column(&H6F, 8)
        End Select
        ' Any other declared type, such as "real" or "varchar(10)", is described as NVARCHAR here.
        ' For "varchar(10)" that gives size min(10 * 2, 8000) = 20. SQL Server would describe the
        ' column with its own type.
        Return New Column(&HE7, If(nums.Length > 0, Math.Min(nums(0) * 2, 8000), 8000))
    End Function

    ' From the first value that is not NULL, for columns without a declared type.
    Shared Function Inferred(rows As List(Of Object()), i As Integer) As Column
        Dim first = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) Not TypeOf v Is DBNull)
        If TypeOf first Is Long Then
            Dim big = rows.Any(Function(r) TypeOf r(i) Is Long AndAlso (CLng(r(i)) > Integer.MaxValue OrElse CLng(r(i)) < Integer.MinValue))
            Return New Column(&H26, If(big, 8, 4))
        End If
        If TypeOf first Is DateTime Then Return New Column(&H6F, 8)
        If TypeOf first Is Boolean Then Return New Column(&H68, 1)
        Return New Column(&HE7, 8000)
    End Function

    Sub WriteInfo(t As TdsWriter)
        t.U8(Type)
        Select Case Type
            Case &HE7
                t.U16(Size)
                t.Bytes(Collation)
            Case Else
                t.U8(Size)
        End Select
    End Sub

    Sub WriteValue(t As TdsWriter, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            If Type = &HE7 Then t.U16(&HFFFF) Else t.U8(0)
            Return
        End If
        Select Case Type
            Case &H26
                t.U8(Size)
                If Size = 4 Then t.I32(CInt(v)) Else t.I64(CLng(v))
            Case &H68
                t.U8(1)
                t.U8(If(CBool(v), 1, 0))
            Case &H6F
                Dim d = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), CultureInfo.InvariantCulture))
                t.U8(8)
                t.I32((d.Date - New DateTime(1900, 1, 1)).Days)
                t.I32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Else
                Dim b = Encoding.Unicode.GetBytes(AsText(v))
                t.U16(b.Length)
                t.Bytes(b)
        End Select
    End Sub

    Shared Function AsText(v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Class

' Reads a request: ALL_HEADERS, strings, and RPC parameter values by their TYPE_INFO.
Class TdsReader
    ReadOnly Data As Byte()
    Public Pos As Integer

    Sub New(data As Byte())
        Me.Data = data
    End Sub

    Function Left() As Integer
        Return Data.Length - Pos
    End Function

    Function Take(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    Function U8() As Integer
        Pos += 1
        Return Data(Pos - 1)
    End Function

    Function U16() As Integer
        Return BitConverter.ToUInt16(Take(2), 0)
    End Function

    Function I32() As Integer
        Return BitConverter.ToInt32(Take(4), 0)
    End Function

    Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(Take(n * 2))
    End Function

    Sub SkipHeaders()
        Pos += BitConverter.ToInt32(Data, Pos)
    End Sub

    Function Value() As Object
        Dim type = U8()
        Select Case type
            Case &H1F : Return DBNull.Value
            Case &H26, &H68, &H6F
                U8()
                Return Decode(type, Take(U8()))
            Case &HE7
                Dim max = U16()
                Take(5)
                If max = &HFFFF Then Return Decode(type, Plp())
                Dim n = U16()
                Return Decode(type, If(n = &HFFFF, Nothing, Take(n)))
        End Select
        ' Only INTN, BITN, DATETIMN, NVARCHAR and the null type are read as parameters, and any
        ' other type throws. SQL Server accepts many more parameter types.
        Throw New NotSupportedException("parameter type 0x" & type.ToString("X2") & " is not served")
    End Function

    ' A value of a (max) type: total length, then chunks up to a zero length.
    Function Plp() As Byte()
        If BitConverter.ToUInt64(Take(8), 0) = ULong.MaxValue Then Return Nothing
        Dim all As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Return all.ToArray()
            all.Write(Take(n), 0, n)
        Loop
    End Function

    Shared Function Decode(type As Integer, b As Byte()) As Object
        If b Is Nothing Then Return DBNull.Value
        If type = &HE7 Then Return Encoding.Unicode.GetString(b)
        If b.Length = 0 Then Return DBNull.Value
        Select Case type
            Case &H26 : If b.Length = 4 Then Return CLng(BitConverter.ToInt32(b, 0)) Else Return BitConverter.ToInt64(b, 0)
            Case &H68 : Return b(0) <> 0
        End Select
        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
    End Function
End Class
