' Stand-in for SQL Server (this program only). SqlServerProxy listens on localhost:5432 for
' psqlODBC (registered as the ODBC driver "SQL Server") and passes PostgreSQL's wire protocol
' through to the PostgreSQL cluster started by start.sh, rewriting the SQL text of Query and
' Parse messages from this program's T-SQL (TSql.vb). Every statement PostgreSQL refuses is
' logged with its text. It also listens on localhost:1433 for SqlClient's TDS (TdsSession.vb).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Module Program
    Public PgPort As Integer = 5433
    Private LogPath As String
    Private ReadOnly LogLock As New Object
    Private Trace As Boolean

    Sub Main(args As String())
        If args.Length > 0 AndAlso args(0) = "--translate" Then ' for trying the rewriter: stdin -> stdout
            Console.Write(TSql.Translate(Console.In.ReadToEnd())) : Return
        End If
        LogPath = If(args.Length > 0, args(0), "proxy.log")
        Dim p = Environment.GetEnvironmentVariable("SELVINO_PG_PORT")
        If Not String.IsNullOrEmpty(p) Then PgPort = CInt(p)
        Trace = Environment.GetEnvironmentVariable("SELVINO_PROXY_TRACE") = "1"
        Log("started: 5432 -> PostgreSQL 127.0.0.1:" & PgPort & "; TDS on 1433")
        Listen(5432, AddressOf PgSession.Run)
        Listen(1433, AddressOf TdsSession.Run)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Sub Log(text As String)
        SyncLock LogLock
            File.AppendAllText(LogPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & text & vbLf)
        End SyncLock
    End Sub

    Sub TraceLog(text As String)
        If Trace Then Log(text)
    End Sub

    Private Sub Listen(port As Integer, handler As Action(Of TcpClient))
        ' Only the IPv4 and IPv6 loopback addresses are bound, so only clients on this machine can
        ' reach either port, whereas a SQL Server instance set up for TCP can also take remote
        ' clients.
        For Each a In {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Dim l As New TcpListener(a, port)
            Try
                l.Start()
            Catch ex As SocketException When a Is IPAddress.IPv6Loopback
                Continue For ' no IPv6 here
            End Try
            Dim t As New Thread(Sub() AcceptLoop(l, handler)) With {.IsBackground = True}
            t.Start()
        Next
    End Sub

    Private Sub AcceptLoop(l As TcpListener, handler As Action(Of TcpClient))
        Do
            Dim c = l.AcceptTcpClient()
            c.NoDelay = True
            Dim t As New Thread(Sub()
                                    Try
                                        handler(c)
                                    Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                                    Catch ex As Exception
                                        Log("session failed: " & ex.ToString())
                                    Finally
                                        c.Close()
                                    End Try
                                End Sub) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module

''' <summary>Buffered reads from a socket; flushes the paired writer before it would block.</summary>
Public Class Reader
    Private ReadOnly s As Stream
    Private ReadOnly b(65535) As Byte
    Private p, n As Integer
    Public BeforeBlock As Action

    Sub New(s As Stream)
        Me.s = s
    End Sub

    Function Fill() As Boolean
        If p < n Then Return True
        If BeforeBlock IsNot Nothing Then BeforeBlock()
        n = s.Read(b, 0, b.Length) : p = 0
        Return n > 0
    End Function

    Function Byte1() As Integer
        If Not Fill() Then Return -1
        p += 1
        Return b(p - 1)
    End Function

    Function Bytes(count As Integer) As Byte()
        Dim r(count - 1) As Byte, k = 0
        While k < count
            If Not Fill() Then Throw New EndOfStreamException()
            Dim m = Math.Min(count - k, n - p)
            Buffer.BlockCopy(b, p, r, k, m) : p += m : k += m
        End While
        Return r
    End Function

    Function BE32() As Integer
        Dim x = Bytes(4)
        Return (CInt(x(0)) << 24) Or (CInt(x(1)) << 16) Or (CInt(x(2)) << 8) Or x(3)
    End Function
End Class

''' <summary>One psqlODBC connection: PostgreSQL protocol 3 passed through, SQL rewritten.</summary>
Public Class PgSession
    Private cl, sv As Stream
    Private lastSql As String = "", lastOrig As String = ""

    Public Shared Sub Run(c As TcpClient)
        Call New PgSession().Go(c)
    End Sub

    Private Sub Go(c As TcpClient)
        Dim cs = c.GetStream()
        Dim cr As New Reader(cs)
        Dim startup As Byte()
        Do
            Dim len = cr.BE32()
            startup = cr.Bytes(len - 4)
            Dim code = Be(startup, 0)
            If code <> 80877103 AndAlso code <> 80877104 Then Exit Do
            cs.WriteByte(AscW("N"c)) ' no SSL, no GSS encryption
        Loop
        Using srv As New TcpClient("127.0.0.1", PgPort)
            srv.NoDelay = True
            Dim ss = srv.GetStream()
            cl = New BufferedStream(cs, 65536) : sv = New BufferedStream(ss, 65536)
            If Be(startup, 0) = 196608 Then startup = FixStartup(startup)
            WriteMsg(sv, Nothing, startup) : sv.Flush()
            Dim sr As New Reader(ss) With {.BeforeBlock = Sub() cl.Flush()}
            cr.BeforeBlock = Sub() sv.Flush()
            Dim back As New Thread(Sub()
                                       Try
                                           Pump(sr, cl, False)
                                       Catch ex As Exception
                                       Finally
                                           cs.Close()
                                       End Try
                                   End Sub) With {.IsBackground = True}
            back.Start()
            Try
                Pump(cr, sv, True)
            Finally
                sv.Flush() : ss.Close()
            End Try
        End Using
    End Sub

    Private Shared Function Be(x As Byte(), i As Integer) As Integer
        Return (CInt(x(i)) << 24) Or (CInt(x(i + 1)) << 16) Or (CInt(x(i + 2)) << 8) Or x(i + 3)
    End Function

    Private Shared Sub WriteMsg(o As Stream, type As Char?, body As Byte())
        If type.HasValue Then o.WriteByte(AscW(type.Value))
        Dim l = body.Length + 4
        o.WriteByte(CByte(l >> 24 And 255)) : o.WriteByte(CByte(l >> 16 And 255))
        o.WriteByte(CByte(l >> 8 And 255)) : o.WriteByte(CByte(l And 255))
        o.Write(body, 0, body.Length)
    End Sub

    ''' <summary>The program's first connection names the master database: it is this one.</summary>
    Private Shared Function FixStartup(m As Byte()) As Byte()
        Dim parts = Encoding.UTF8.GetString(m, 4, m.Length - 4).Split(ChrW(0))
        For i = 0 To parts.Length - 2 Step 2
            ' On SQL Server, master is the system database that holds the server-wide catalog.
            ' Here a startup that names master is sent to the program's own database instead, so
            ' anything the program creates while "in master" ends up there.
            If parts(i) = "database" AndAlso parts(i + 1).ToLowerInvariant() = "master" Then parts(i + 1) = "JALRIVIA_Audit"
        Next
        Dim body = Encoding.UTF8.GetBytes(String.Join(ChrW(0), parts))
        Dim r(body.Length + 3) As Byte
        Buffer.BlockCopy(m, 0, r, 0, 4) : Buffer.BlockCopy(body, 0, r, 4, body.Length)
        Return r
    End Function

    Private Sub Pump(r As Reader, o As Stream, fromClient As Boolean)
        Do
            Dim t = r.Byte1()
            If t < 0 Then Return
            Dim body = r.Bytes(r.BE32() - 4)
            Dim type = ChrW(t)
            If fromClient AndAlso (type = "Q"c OrElse type = "P"c) Then body = Rewrite(type, body)
            If Not fromClient AndAlso type = "E"c Then LogError(body)
            WriteMsg(o, type, body)
            If fromClient AndAlso type = "X"c Then Return
        Loop
    End Sub

    Private Function Rewrite(type As Char, body As Byte()) As Byte()
        ' Query: sql\0. Parse: name\0 sql\0 then parameter types.
        Dim start = 0
        If type = "P"c Then start = Array.IndexOf(body, CByte(0)) + 1
        Dim z = Array.IndexOf(body, CByte(0), start)
        Dim sql = Encoding.UTF8.GetString(body, start, z - start)
        Dim tr = TSql.Translate(sql)
        lastOrig = sql : lastSql = tr
        If tr = sql Then Return body
        TraceLog("REWROTE " & sql & vbLf & "     AS " & tr)
        Dim nb = Encoding.UTF8.GetBytes(tr)
        Dim r(start + nb.Length + body.Length - z - 1) As Byte
        Buffer.BlockCopy(body, 0, r, 0, start)
        Buffer.BlockCopy(nb, 0, r, start, nb.Length)
        Buffer.BlockCopy(body, z, r, start + nb.Length, body.Length - z)
        Return r
    End Function

    Private Sub LogError(body As Byte())
        Dim f As New Dictionary(Of Char, String)
        Dim i = 0
        While i < body.Length AndAlso body(i) <> 0
            Dim z = Array.IndexOf(body, CByte(0), i + 1)
            f(ChrW(body(i))) = Encoding.UTF8.GetString(body, i + 1, z - i - 1)
            i = z + 1
        End While
        Dim msg = "REFUSED " & If(f.ContainsKey("C"c), f("C"c), "") & " " & If(f.ContainsKey("M"c), f("M"c), "") &
                  If(f.ContainsKey("P"c), " (at " & f("P"c) & ")", "") & vbLf & "  SQL: " & lastSql
        If lastOrig <> lastSql Then msg &= vbLf & "  FROM: " & lastOrig
        Log(msg)
    End Sub
End Class
