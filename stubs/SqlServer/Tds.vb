' Stand-in for SQL Server used for running and testing the program here: TDS 7.4 packets,
' tokens written to the client, and parameter values read from RPC requests.
Imports System.IO
Imports System.Numerics
Imports System.Text

Public Class TdsMessage
    Public Type As Byte, Status As Byte, Data As Byte()
End Class

' Writes response tokens and sends them as type-4 packets; a DONE is held back until it is
' known whether more follows (DONE_MORE) or the response ends.
Public Class TdsWriter
    Private ReadOnly net As Stream
    Private buf As New MemoryStream()
    Private held As Byte() = Nothing
    Public PacketSize As Integer = 4096
    ''' <summary>
    ''' This one collation is sent for the session and for every text column. SQL Server reports
    ''' each column's own collation.
    ''' </summary>
    Public Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS

    Public Sub New(s As Stream)
        net = s
    End Sub

    Public Sub B(v As Integer)
        ReleaseDone()
        buf.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub Bytes(v As Byte())
        ReleaseDone()
        buf.Write(v, 0, v.Length)
    End Sub
    Public Sub U16(v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub
    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarchar(s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarchar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Integer, newV As String, oldV As String)
        B(&HE3) : U16(3 + 2 * (newV.Length + oldV.Length)) : B(type) : BVarchar(newV) : BVarchar(oldV)
    End Sub
    Public Sub EnvCollation()
        B(&HE3) : U16(8) : B(7) : B(5) : Bytes(Collation) : B(0)
    End Sub
    Public Sub LoginAck()
        Dim prog = "Microsoft SQL Server"
        B(&HAD) : U16(10 + prog.Length * 2) : B(1)
        Bytes({&H74, 0, 0, 4}) : BVarchar(prog) : Bytes({15, 0, 7, &HD0})
    End Sub
    Public Sub ErrorToken(number As Integer, cls As Integer, msg As String)
        Dim srv = Environment.MachineName
        B(&HAA) : U16(14 + 2 * (msg.Length + srv.Length))
        ' State, procedure name and line number are fixed at 1, empty and 1. SQL Server reports
        ' the actual state and the line of the failing statement.
        I32(number) : B(1) : B(cls) : UsVarchar(msg) : BVarchar(srv) : BVarchar("") : I32(1)
    End Sub
    Public Sub ReturnStatus(v As Integer)
        B(&H79) : I32(v)
    End Sub

    ' Queue a DONE (FD), DONEPROC (FE) or DONEINPROC (FF). DONE_MORE is added if anything follows.
    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        ReleaseDone()
        held = New Byte(12) {}
        held(0) = CByte(token)
        BitConverter.GetBytes(CUShort(status)).CopyTo(held, 1)
        BitConverter.GetBytes(CUShort(curCmd)).CopyTo(held, 3)
        BitConverter.GetBytes(count).CopyTo(held, 5)
    End Sub
    Private Sub ReleaseDone()
        If held Is Nothing Then Return
        Dim d = held : held = Nothing
        d(1) = d(1) Or CByte(1)
        buf.Write(d, 0, d.Length)
        If buf.Length >= PacketSize * 4 Then SendPackets(False)
    End Sub

    ' Ends the response: the held DONE goes out as final (or a plain DONE if none).
    Public Sub Finish()
        If held Is Nothing Then Done(&HFD, 0, 0, 0)
        buf.Write(held, 0, held.Length) : held = Nothing
        SendPackets(True)
    End Sub

    ' Sends what was written without a DONE (PRELOGIN answer).
    Public Sub FlushRaw()
        SendPackets(True)
    End Sub

    Private Sub SendPackets(final As Boolean)
        Dim data = buf.ToArray(), pos = 0, room = PacketSize - 8
        Dim keep = If(final, 0, data.Length Mod room)
        While pos < data.Length - keep OrElse (final AndAlso pos = 0 AndAlso data.Length = 0)
            Dim n = Math.Min(room, data.Length - pos)
            Dim last = final AndAlso pos + n >= data.Length
            ' The SPID field holds the same value for every session here. SQL Server puts the
            ' session's own SPID in it.
            Dim packet As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 51, 1, 0}
            Array.Resize(packet, n + 8)
            Array.Copy(data, pos, packet, 8, n)
            net.Write(packet, 0, packet.Length)
            pos += n
            If last Then Exit While
        End While
        buf = New MemoryStream()
        buf.Write(data, pos, data.Length - pos)
        net.Flush()
    End Sub

    ' ---- result sets ----
    Public Class Col
        Public Name As String, Kind As Char, Size As Integer, Prec As Integer, Scale As Integer
    End Class

    ' Kind: I int (Size 1/2/4/8), F float (8), M decimal, D datetime, T bit, S nvarchar
    ' (Size in chars, 0 = MAX), Y varbinary (Size in bytes, 0 = MAX).
    Public Sub ColMetadata(cols As List(Of Col))
        B(&H81) : U16(cols.Count)
        For Each c In cols
            ' Every column is flagged nullable with user type 0, whatever the MariaDB column
            ' allows. SQL Server reports each column's real nullability.
            I32(0) : U16(1)
            Select Case c.Kind
                Case "I"c : B(&H26) : B(c.Size)
                Case "F"c : B(&H6D) : B(8)
                Case "T"c : B(&H68) : B(1)
                Case "D"c : B(&H6F) : B(8)
                Case "M"c : B(&H6A) : B(17) : B(c.Prec) : B(c.Scale)
                Case "S"c : B(&HE7) : U16(If(c.Size = 0, &HFFFF, c.Size * 2)) : Bytes(Collation)
                Case "Y"c : B(&HA5) : U16(If(c.Size = 0, &HFFFF, c.Size))
            End Select
            BVarchar(c.Name)
        Next
    End Sub

    Public Sub Row(cols As List(Of Col), values As Object())
        B(&HD1)
        For i = 0 To cols.Count - 1
            Dim c = cols(i), v = values(i)
            Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
            Select Case c.Kind
                Case "S"c, "Y"c
                    Dim data As Byte() = Nothing
                    If Not isNull Then data = If(c.Kind = "S"c, Encoding.Unicode.GetBytes(ToText(v)), CType(v, Byte()))
                    If c.Size = 0 Then
                        If isNull Then I64(-1) : Continue For
                        I64(data.Length)
                        If data.Length > 0 Then I32(data.Length) : Bytes(data)
                        I32(0)
                    ElseIf isNull Then
                        U16(&HFFFF)
                    Else
                        U16(data.Length) : Bytes(data)
                    End If
                Case Else
                    If isNull Then B(0) : Continue For
                    Select Case c.Kind
                        Case "I"c
                            B(c.Size)
                            Select Case c.Size
                                Case 1 : B(CByte(v))
                                Case 2 : Bytes(BitConverter.GetBytes(CShort(v)))
                                Case 4 : I32(CInt(v))
                                Case Else : I64(CLng(v))
                            End Select
                        Case "F"c : B(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
                        Case "T"c : B(1) : B(If(CBool(v), 1, 0))
                        Case "D"c
                            Dim d = CDate(v), base = New DateTime(1900, 1, 1)
                            ' Dates before 1753-01-01 cannot be held by datetime, so they are sent
                            ' as that date. SQL Server never holds such a datetime and fails the
                            ' conversion instead.
                            If d < New DateTime(1753, 1, 1) Then d = New DateTime(1753, 1, 1)
                            Dim ticks = CLng(Math.Round((d - d.Date).TotalMilliseconds * 0.3)), days = (d.Date - base).Days
                            If ticks >= 25920000 Then ticks = 0 : days += 1
                            B(8) : I32(days) : I32(CInt(ticks))
                        Case "M"c
                            Dim m = CDec(v), digits = Math.Abs(Decimal.Round(m, c.Scale)).ToString("F" & c.Scale, Globalization.CultureInfo.InvariantCulture)
                            Dim mag = BigInteger.Parse(digits.Replace(".", "")).ToByteArray()
                            Dim sixteen(15) As Byte
                            Array.Copy(mag, sixteen, Math.Min(16, mag.Length))
                            B(17) : B(If(m < 0, 0, 1)) : Bytes(sixteen)
                    End Select
            End Select
        Next
    End Sub

    Public Shared Function ToText(v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

' Reads values from a request payload (LOGIN7 fields, RPC names and parameters).
Public Class TdsReader
    Public Data As Byte(), Pos As Integer

    Public Sub New(d As Byte(), Optional start As Integer = 0)
        Data = d : Pos = start
    End Sub
    Public Function B() As Integer
        Pos += 1 : Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function Take(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(Data, Pos, r, 0, n) : Pos += n
        Return r
    End Function
    Public Function Ucs2(chars As Integer) As String
        Pos += chars * 2 : Return Encoding.Unicode.GetString(Data, Pos - chars * 2, chars * 2)
    End Function
    Public Function UInt(n As Integer) As Long ' little-endian unsigned of n bytes
        Dim r As Long = 0
        For k = n - 1 To 0 Step -1 : r = (r << 8) Or Data(Pos + k) : Next
        Pos += n : Return r
    End Function

    ' One RPC parameter: TYPE_INFO then value. Returns Nothing for NULL.
    Public Function ParamValue() As Object
        Dim t = B()
        Select Case t
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUID
                B()
                Dim n = B()
                If n = 0 Then Return Nothing
                Select Case t
                    Case &H26
                        Dim v = UInt(n)
                        Select Case n
                            Case 1 : Return CByte(v)
                            Case 2 : Return CShort(If(v > 32767, v - 65536, v))
                            Case 4 : Return CInt(If(v > Integer.MaxValue, v - 4294967296L, v))
                            Case Else : Return v
                        End Select
                    Case &H68 : Return B() <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(Take(4), 0)), BitConverter.ToDouble(Take(8), 0))
                    Case &H6E
                        If n = 4 Then Return CDec(I32()) / 10000D
                        Dim hi = CLng(I32()), lo = UInt(4)
                        Return CDec((hi << 32) Or lo) / 10000D
                    Case &H6F
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                        Dim days = I32(), ticks = UInt(4)
                        Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3))
                    Case Else : Return New Guid(Take(16))
                End Select
            Case &H6A, &H6C ' DECIMALN NUMERICN
                B() : B()
                Dim scale = B(), n = B()
                If n = 0 Then Return Nothing
                Dim sign = B(), mag(15) As Byte
                Array.Copy(Take(n - 1), mag, n - 1)
                Return New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), sign = 0, CByte(scale))
            Case &H28, &H29, &H2A, &H2B ' DATE TIME DATETIME2 DATETIMEOFFSET
                Dim scale = If(t = &H28, 0, B()), n = B()
                If n = 0 Then Return Nothing
                Dim timeLen = If(t = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim time = TimeSpan.FromTicks(UInt(timeLen) * CLng(Math.Pow(10, 7 - scale)))
                If t = &H29 Then Return time
                Dim d = New DateTime(1, 1, 1).AddDays(UInt(3)).Add(time)
                If t = &H2B Then d = d.AddMinutes(CShort(U16()))
                Return d
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' (N)VARCHAR (N)CHAR VARBINARY BINARY
                Dim max = U16()
                Dim isText = t <> &HA5 AndAlso t <> &HAD
                If isText Then Take(5)
                Dim raw As Byte()
                If max = &HFFFF Then
                    Dim total = UInt(8)
                    If total = -1 Then Return Nothing
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = I32()
                        If chunk = 0 Then Exit Do
                        ms.Write(Data, Pos, chunk) : Pos += chunk
                    Loop
                    raw = ms.ToArray()
                Else
                    Dim n = U16()
                    If n = &HFFFF Then Return Nothing
                    raw = Take(n)
                End If
                If Not isText Then Return raw
                ' Non-Unicode text is decoded as code page 1252, whatever collation the TYPE_INFO
                ' carried (those five bytes were skipped above). SQL Server uses the code page of
                ' the parameter's collation.
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(raw), Encoding.GetEncoding(1252).GetString(raw))
            Case &H1F : Return Nothing
            Case Else
                ' Types not listed throw here, for example fixed-length INT4, XML, SQL_VARIANT,
                ' UDT and table-valued parameters. SQL Server accepts them.
                Throw New NotSupportedException("parameter type 0x" & t.ToString("X2"))
        End Select
    End Function
End Class
