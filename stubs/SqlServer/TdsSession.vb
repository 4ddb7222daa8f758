' Stand-in for SQL Server (this program only): SqlClient's TDS protocol on localhost:1433, as far
' as SqlBulkCopy needs it. Login (no encryption) is checked by opening an ODBC connection with the
' same login through the proxy; the target table's columns come from PostgreSQL's catalogue (names
' as the CREATE TABLE wrote them, kept in the table comment); bulk rows become INSERTs.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions

Public Class TdsSession
    Private s As Stream, r As Reader, db As OdbcConnection, packetId As Byte
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34} ' Latin1_General CI_AS

    Private Class Col
        Public Name As String, Type As Byte, Len, Prec, Scale As Integer
    End Class

    Public Shared Sub Run(c As TcpClient)
        Dim t As New TdsSession
        t.s = c.GetStream() : t.r = New Reader(t.s)
        Try
            t.Loop_()
        Finally
            If t.db IsNot Nothing Then t.db.Close()
        End Try
    End Sub

    Private Sub Loop_()
        Do
            Dim payload As New MemoryStream, type = -1, status = 0
            Do
                type = r.Byte1()
                If type < 0 Then Return
                Dim h = r.Bytes(7)
                status = h(0)
                Dim b = r.Bytes(((CInt(h(1)) << 8) Or h(2)) - 8)
                payload.Write(b, 0, b.Length)
            Loop While (status And 1) = 0
            Dim p = payload.ToArray(), o As New MemoryStream, w As New BinaryWriter(o)
            Try
                Select Case type
                    Case &H12 : Prelogin(w)
                    Case &H10 : Login(p, w)
                    Case &H1 : Batch(Encoding.Unicode.GetString(p, BitConverter.ToInt32(p, 0), p.Length - BitConverter.ToInt32(p, 0)), w)
                    Case &H7 : Bulk(p, w)
                    ' An attention only gets a DONE with the attention flag set. Unlike SQL
                    ' Server, nothing is cancelled, because each request is handled in full before
                    ' the next one is read.
                    Case &H6 : Done(w, &H20, 0) ' attention: acknowledged
                    Case Else : Done(w, 0, 0)
                End Select
            Catch ex As Exception
                Program.Log("TDS: " & ex.Message)
                o.SetLength(0) : Err(w, 4002, ex.Message) : Done(w, 2, 0)
            End Try
            Send(&H4, o.ToArray())
        Loop
    End Sub

    Private Sub Send(type As Byte, data As Byte())
        Dim pos = 0
        Do
            Dim n = Math.Min(4088, data.Length - pos), last = pos + n >= data.Length
            packetId = CByte((packetId + 1) And 255)
            ' The SPID bytes are always 0 here, whereas SQL Server puts the session's process id
            ' in them.
            Dim h As Byte() = {type, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, packetId, 0}
            s.Write(h, 0, 8) : s.Write(data, pos, n) : pos += n
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

    Private Sub Prelogin(w As BinaryWriter)
        ' options VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS; offsets big-endian
        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            12, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Shared Function Field(p As Byte(), at As Integer) As String
        Return Encoding.Unicode.GetString(p, BitConverter.ToUInt16(p, at), BitConverter.ToUInt16(p, at + 2) * 2)
    End Function

    Private Sub Login(p As Byte(), w As BinaryWriter)
        Dim user = Field(p, 40), dbName = Field(p, 68)
        Dim pw = New Byte(BitConverter.ToUInt16(p, 46) * 2 - 1) {}
        For i = 0 To pw.Length - 1
            Dim b = p(BitConverter.ToUInt16(p, 44) + i) Xor &HA5
            pw(i) = CByte(((b And 15) << 4) Or (b >> 4))
        Next
        ' With no database in the login, a fixed database is used, unlike SQL Server, which uses
        ' the login's default database.
        If dbName = "" Then dbName = "JALRIVIA_Audit"
        Try
            db = New OdbcConnection("Driver={SQL Server};server=localhost;database=" & dbName & ";uid=" & user & ";pwd=" & Encoding.Unicode.GetString(pw))
            db.Open()
        Catch ex As Exception
            Err(w, 18456, "Login failed for user '" & user & "'.") : Done(w, 2, 0) : Return
        End Try
        EnvChange(w, 1, Name(dbName), Name("master"))
        EnvChange(w, 7, New Byte() {5}.Concat(Collation).ToArray(), New Byte() {0})
        Dim prog = Name("Microsoft SQL Server")
        w.Write(CByte(&HAD)) : w.Write(CShort(1 + 4 + prog.Length + 4))
        w.Write(New Byte() {1, &H74, 0, 0, 4}) : w.Write(prog) : w.Write(New Byte() {12, 0, 7, &HD0})
        Done(w, 0, 0)
    End Sub

    ''' <summary>B_VARCHAR: length in characters, then UTF-16.</summary>
    Private Shared Function Name(x As String) As Byte()
        Return New Byte() {CByte(x.Length)}.Concat(Encoding.Unicode.GetBytes(x)).ToArray()
    End Function

    Private Shared Sub EnvChange(w As BinaryWriter, type As Byte, nv As Byte(), ov As Byte())
        w.Write(CByte(&HE3)) : w.Write(CShort(1 + nv.Length + ov.Length)) : w.Write(type) : w.Write(nv) : w.Write(ov)
    End Sub

    Private Shared Sub Done(w As BinaryWriter, status As Short, count As Long)
        w.Write(CByte(&HFD)) : w.Write(status) : w.Write(CShort(0)) : w.Write(count)
    End Sub

    Private Shared Sub Err(w As BinaryWriter, number As Integer, msg As String)
        Dim m = Encoding.Unicode.GetBytes(msg), srv = Name("localhost")
        w.Write(CByte(&HAA)) : w.Write(CShort(4 + 1 + 1 + 2 + m.Length + srv.Length + 1 + 4))
        w.Write(number) : w.Write(CByte(1)) : w.Write(CByte(16)) : w.Write(CShort(msg.Length)) : w.Write(m)
        w.Write(srv) : w.Write(CByte(0)) : w.Write(0)
    End Sub

    Private Sub Batch(sql As String, w As BinaryWriter)
        Dim m = Regex.Match(sql, "select \* from (.+?) SET FMTONLY OFF", RegexOptions.IgnoreCase)
        Dim ib = Regex.Match(sql, "^\s*insert bulk\s+(\S+?)\s*\(", RegexOptions.IgnoreCase)
        If ib.Success Then bulkTable = ib.Groups(1).Value.Replace("[", "").Replace("]", "")
        ' Any other batch gets an empty DONE and is never run, whereas SQL Server executes every
        ' statement it is sent.
        If Not m.Success Then Done(w, 0, 0) : Return ' insert bulk ..., SET options: nothing to do
        ' select @@trancount; the table's columns (no rows); sp_tablecollations: a row per column
        Meta(w, {New Col With {.Name = "", .Type = &H26, .Len = 4}})
        ' @@trancount is always reported as 0 here, whatever transactions the client has begun.
        w.Write(CByte(&HD1)) : w.Write(CByte(4)) : w.Write(0) : Done(w, &H11, 1)
        Dim cols = Columns(m.Groups(1).Value)
        If cols.Count = 0 Then Err(w, 208, "Invalid object name '" & m.Groups(1).Value & "'.") : Done(w, 2, 0) : Return
        Meta(w, cols) : Done(w, 1, 0)
        Dim nv = Function(n As String) New Col With {.Name = n, .Type = &HE7, .Len = 256}
        Meta(w, {New Col With {.Name = "colid", .Type = &H26, .Len = 4}, nv("name"), nv("tds_collation"), nv("collation_name")})
        For i = 0 To cols.Count - 1
            w.Write(CByte(&HD1)) : w.Write(CByte(4)) : w.Write(i + 1)
            Dim nb = Encoding.Unicode.GetBytes(cols(i).Name)
            ' Both collation columns are NULL (length -1) for every column, unlike
            ' sp_tablecollations on SQL Server, which gives each column's collation.
            w.Write(CShort(nb.Length)) : w.Write(nb) : w.Write(CShort(-1)) : w.Write(CShort(-1))
        Next
        Done(w, &H10, cols.Count)
    End Sub

    ''' <summary>The table's columns as SQL Server would describe them.</summary>
    Private Function Columns(table As String) As List(Of Col)
        ' Any schema or database prefix is dropped and the table is always looked up in dbo,
        ' whereas SQL Server resolves the name in the schema given.
        table = table.Split("."c).Last().Trim("["c, "]"c, """"c).ToLowerInvariant()
        Dim cmd As New OdbcCommand("SELECT column_name, udt_name, numeric_precision, numeric_scale, obj_description(('dbo.' || table_name)::regclass) " &
                                   "FROM information_schema.columns WHERE table_schema = 'dbo' AND table_name = '" & table.Replace("'", "''") & "' ORDER BY ordinal_position", db)
        Dim cols As New List(Of Col)
        Using rd = cmd.ExecuteReader()
            While rd.Read()
                ' A PostgreSQL type not listed below is described as an 8-byte float rather than
                ' as its own type.
                Dim c As New Col With {.Name = rd.GetString(0), .Type = &H6D, .Len = 8}
                Dim declared = If(rd.IsDBNull(4), "", rd.GetString(4)).Split(","c).FirstOrDefault(Function(x) x.ToLowerInvariant() = c.Name)
                If declared IsNot Nothing Then c.Name = declared
                Select Case rd.GetString(1)
                    Case "citext", "text", "varchar", "bpchar" : c.Type = &HE7 : c.Len = 8000
                    Case "timestamp" : c.Type = &H6F
                    Case "int2" : c.Type = &H68 : c.Len = 1 ' bit
                    Case "int4" : c.Type = &H26 : c.Len = 4
                    Case "int8" : c.Type = &H26
                    Case "numeric" : c.Type = &H6C : c.Len = 17 : c.Prec = rd.GetInt32(2) : c.Scale = rd.GetInt32(3)
                End Select
                cols.Add(c)
            End While
        End Using
        Return cols
    End Function

    Private Sub Meta(w As BinaryWriter, cols As IList(Of Col))
        w.Write(CByte(&H81)) : w.Write(CShort(cols.Count))
        For Each c In cols
            w.Write(0) : w.Write(CShort(9)) : w.Write(c.Type)
            If c.Type = &HE7 Then
                w.Write(CShort(c.Len)) : w.Write(Collation)
            Else
                w.Write(CByte(c.Len))
                If c.Type = &H6C Then w.Write(CByte(c.Prec)) : w.Write(CByte(c.Scale))
            End If
            w.Write(Name(c.Name))
        Next
    End Sub

    ''' <summary>BulkLoadBCP: COLMETADATA, ROWs, DONE; the rows are inserted into the table named
    ''' by the "insert bulk" that came before.</summary>
    Private Sub Bulk(p As Byte(), w As BinaryWriter)
        Dim rd As New BinaryReader(New MemoryStream(p)), cols As New List(Of Col), rows As New List(Of String)
        rd.ReadByte()
        For i = 1 To rd.ReadUInt16()
            rd.ReadInt32() : rd.ReadUInt16()
            Dim c As New Col With {.Type = rd.ReadByte()}
            Select Case c.Type
                Case &HE7, &HA7, &HEF, &HAF : c.Len = rd.ReadUInt16() : rd.ReadBytes(5)
                Case &HA5, &HAD : c.Len = rd.ReadUInt16()
                Case &H6C, &H6A : c.Len = rd.ReadByte() : c.Prec = rd.ReadByte() : c.Scale = rd.ReadByte()
                Case &H26, &H6D, &H68, &H6F, &H6E : c.Len = rd.ReadByte()
            End Select
            c.Name = Encoding.Unicode.GetString(rd.ReadBytes(rd.ReadByte() * 2))
            cols.Add(c)
        Next
        While rd.ReadByte() = &HD1
            rows.Add("(" & String.Join(",", cols.Select(Function(c) Value(rd, c))) & ")")
        End While
        Dim n = 0
        For k = 0 To rows.Count - 1 Step 500
            Dim cmd As New OdbcCommand("INSERT INTO " & bulkTable & " (" & String.Join(",", cols.Select(Function(c) c.Name)) & ") VALUES " &
                                       String.Join(",", rows.Skip(k).Take(500)), db)
            n += cmd.ExecuteNonQuery()
        Next
        Done(w, &H10, n)
    End Sub

    Private bulkTable As String

    ''' <summary>One value of a bulk row, as an SQL literal.</summary>
    Private Shared Function Value(rd As BinaryReader, c As Col) As String
        Dim inv = CultureInfo.InvariantCulture
        Select Case c.Type
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim n = rd.ReadUInt16()
                If n = &HFFFF Then Return "NULL"
                Dim b = rd.ReadBytes(n)
                Dim t = If(c.Type = &HE7 OrElse c.Type = &HEF, Encoding.Unicode.GetString(b), Encoding.Default.GetString(b))
                Return "'" & t.Replace("'", "''") & "'"
        End Select
        Dim len = rd.ReadByte()
        If len = 0 Then Return "NULL"
        Dim v = rd.ReadBytes(len)
        Select Case c.Type
            Case &H6D : Return If(len = 8, BitConverter.ToDouble(v, 0).ToString("R", inv), BitConverter.ToSingle(v, 0).ToString("R", inv))
            Case &H68 : Return If(v(0) <> 0, "1", "0")
            Case &H26 : Return If(len = 8, BitConverter.ToInt64(v, 0), If(len = 4, BitConverter.ToInt32(v, 0), If(len = 2, BitConverter.ToInt16(v, 0), v(0)))).ToString(inv)
            Case &H6F
                Dim d = If(len = 8, New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(BitConverter.ToUInt32(v, 4) * 10 / 3.0),
                           New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2)))
                Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss.fff", inv) & "'"
            Case &H6C, &H6A
                Dim m As New BigInteger(v.Skip(1).Concat({CByte(0)}).ToArray())
                Return If(v(0) = 0, "-", "") & (CDec(m.ToString()) / CDec(Math.Pow(10, c.Scale))).ToString(inv)
        End Select
        Throw New NotSupportedException("TDS type " & c.Type)
    End Function
End Class
