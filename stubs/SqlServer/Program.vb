' Stand-in for SQL Server used for running and testing the program here. Listens on
' 127.0.0.1:1433 (or the port given as first argument or in SQLSERVER_PORT), speaks TDS 7.4
' without TLS, checks logins against MariaDB (127.0.0.1:3306, or MARIADB_PORT) and runs each
' request there; every SQL Server database is the MariaDB database of the same name.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports MySqlConnector

Module Program
    Public MariaPort As String = If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3306")
    Private lastId As Integer
    Private ReadOnly logLock As New Object

    Sub Main(args As String())
        Dim port = If(args.Length > 0, args(0), If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "1433"))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(port))
        listener.Start()
        Log(0, "listening on 127.0.0.1:" & port & ", MariaDB at 127.0.0.1:" & MariaPort)
        Do
            Dim s As New Session(listener.AcceptTcpClient(), Interlocked.Increment(lastId))
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Sub Log(id As Integer, msg As String)
        msg = Text.RegularExpressions.Regex.Replace(msg, "\s+", " ").Trim()
        If msg.Length > 220 Then msg = msg.Substring(0, 220) & "..."
        SyncLock logLock
            Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " #" & id & " " & msg)
        End SyncLock
    End Sub
End Module

' A SQL Server error to send back as an ERROR token.
Public Class SqlError
    Inherits Exception
    Public Number As Integer, Severity As Integer
    Public Sub New(number As Integer, msg As String, Optional severity As Integer = 16)
        MyBase.New(msg)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class

' One client connection: PRELOGIN, LOGIN7, then SQL batches, RPCs and attentions.
Public Class Session
    Public Id As Integer, W As TdsWriter, Db As MySqlConnection
    Public User As String = "", LoginDb As String = "", CurrentDb As String = "master"
    Private ReadOnly client As TcpClient, net As NetworkStream

    Public Sub New(c As TcpClient, id As Integer)
        client = c : Me.Id = id : c.NoDelay = True : net = c.GetStream() : W = New TdsWriter(net)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim m = ReadMessage()
                If m Is Nothing Then Exit Do
                Select Case m.Type
                    Case 18 : PreLogin()
                    Case 16 : If Not Login(m.Data) Then Exit Do
                    Case 1, 3
                        If Db Is Nothing Then Exit Do
                        ' Both reset flags get the same reset here: 0x08, and 0x10, which asks to
                        ' keep the open transaction. SQL Server keeps the transaction for 0x10.
                        If (m.Status And &H18) <> 0 Then ResetSession()
                        Dim ex As New Executor(Me)
                        If m.Type = 1 Then
                            Dim r As New TdsReader(m.Data, BitConverter.ToInt32(m.Data, 0))
                            ex.RunBatch(r.Ucs2((m.Data.Length - r.Pos) \ 2), False)
                        Else
                            ex.RunRpc(m.Data)
                        End If
                    ' An attention is answered with DONE_ATTN at once, and nothing is cancelled.
                    ' Each request has already run to completion on this thread before the next
                    ' message is read. SQL Server stops the running request instead.
                    Case 6 : W.Done(&HFD, &H20, 0, 0) : W.Finish()
                    Case Else
                        W.ErrorToken(40000, 16, "Request type " & m.Type & " is not supported by this server.")
                        W.Done(&HFD, 2, 0, 0) : W.Finish()
                End Select
            Loop
        Catch ex As Exception
            Log(Id, "connection error: " & ex.Message)
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            client.Close()
            Log(Id, "closed")
        End Try
    End Sub

    ' Packets up to the one with END OF MESSAGE; Nothing when the client has gone.
    Private Function ReadMessage() As TdsMessage
        Dim msg As New TdsMessage, data As New MemoryStream(), hdr(7) As Byte, first = True
        Do
            If Not ReadExact(hdr, 8) Then Return Nothing
            Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
            Dim body(len - 9) As Byte
            If Not ReadExact(body, len - 8) Then Return Nothing
            data.Write(body, 0, body.Length)
            If first Then msg.Type = hdr(0) : msg.Status = hdr(1) : first = False
            If (hdr(1) And 1) <> 0 Then Exit Do
        Loop
        msg.Data = data.ToArray()
        Return msg
    End Function

    Private Function ReadExact(b As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim k = net.Read(b, got, n - got)
            If k <= 0 Then Return False
            got += k
        End While
        Return True
    End Function

    ' Options VERSION, ENCRYPTION (NOT_SUP), INSTOPT, THREADID, MARS (off).
    Private Sub PreLogin()
        Dim opts = {0, 1, 2, 3, 4}, lens = {6, 1, 1, 0, 1}, offset = 26
        For k = 0 To 4
            W.B(opts(k)) : W.B(offset >> 8) : W.B(offset And &HFF) : W.B(0) : W.B(lens(k))
            offset += lens(k)
        Next
        W.B(&HFF)
        W.Bytes({15, 0, 7, &HD0, 0, 0, 2, 0, 0})
        W.FlushRaw()
    End Sub

    Private Function Login(d As Byte()) As Boolean
        Dim field = Function(at As Integer) New TdsReader(d, BitConverter.ToUInt16(d, at)).Ucs2(BitConverter.ToUInt16(d, at + 2))
        User = field(40) : LoginDb = field(68)
        Dim pwd = New TdsReader(d, BitConverter.ToUInt16(d, 44)).Take(2 * BitConverter.ToUInt16(d, 46))
        For k = 0 To pwd.Length - 1
            Dim x = pwd(k) Xor &HA5
            pwd(k) = CByte(((x << 4) Or (x >> 4)) And &HFF)
        Next
        Dim csb As New MySqlConnectionStringBuilder With {
            .Server = "127.0.0.1", .Port = CUInt(MariaPort), .UserID = User,
            .Password = Encoding.Unicode.GetString(pwd), .Database = LoginDb,
            .AllowUserVariables = True, .Pooling = False, .CharacterSet = "utf8mb4",
            .ConvertZeroDateTime = True, .DefaultCommandTimeout = 0}
        Try
            Db = New MySqlConnection(csb.ConnectionString)
            Db.Open()
        Catch ex As MySqlException
            Log(Id, "login " & User & " db=" & LoginDb & " failed: " & ex.Message)
            Db = Nothing
            If ex.Number = 1049 OrElse (ex.Number = 1044 AndAlso LoginDb <> "") Then
                W.ErrorToken(4060, 11, "Cannot open database """ & LoginDb & """ requested by the login. The login failed.")
            End If
            W.ErrorToken(18456, 14, "Login failed for user '" & User & "'.")
            W.Done(&HFD, 2, 0, 0) : W.Finish()
            Return False
        End Try
        If LoginDb = "" Then LoginDb = "master"
        CurrentDb = LoginDb
        Dim packetSize = BitConverter.ToInt32(d, 8)
        W.EnvChange(1, CurrentDb, "master")
        W.EnvCollation()
        W.LoginAck()
        W.EnvChange(4, packetSize.ToString(), "4096")
        W.Done(&HFD, 0, 0, 0) : W.Finish()
        W.PacketSize = Math.Max(512, Math.Min(packetSize, 4096))
        Log(Id, "login " & User & " db=" & CurrentDb & " ok")
        Return True
    End Function

    ' Reset flag from connection pooling: back to the login database, no session variables.
    Private Sub ResetSession()
        Db.ResetConnectionAsync().GetAwaiter().GetResult()
        If LoginDb <> "master" Then Db.ChangeDatabase(LoginDb)
        CurrentDb = LoginDb
    End Sub
End Class
