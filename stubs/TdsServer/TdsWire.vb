' Stand-in for SQL Server for this project's tries and tests: TDS packets and tokens.

Public Class TdsMessage
    Public Type As Byte
    Public Status As Byte
    Public Data As Byte()
End Class

' Builds one response message and sends it split into packets.
Public Class TdsOut
    Public ReadOnly Buf As New MemoryStream()

    Public Sub B(v As Integer)
        Buf.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub I32(v As Integer)
        Buf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub U32(v As UInteger)
        Buf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub I64(v As Long)
        Buf.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub
    Public Sub Bytes(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub
    Public Sub BVarchar(s As String)
        s = If(s, "")
        If s.Length > 255 Then s = s.Substring(0, 255)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarchar(s As String)
        s = If(s, "")
        If s.Length > 65535 Then s = s.Substring(0, 65535)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ' the token stream
    Public Sub EnvChange(typ As Integer, newV As String, oldV As String)
        Dim t As New TdsOut
        t.B(typ) : t.BVarchar(newV) : t.BVarchar(oldV)
        B(&HE3) : U16(CInt(t.Buf.Length)) : Bytes(t.Buf.ToArray())
    End Sub
    Public Sub EnvChangeBytes(typ As Integer, newV As Byte(), oldV As Byte())
        Dim t As New TdsOut
        t.B(typ) : t.B(newV.Length) : t.Bytes(newV) : t.B(oldV.Length) : t.Bytes(oldV)
        B(&HE3) : U16(CInt(t.Buf.Length)) : Bytes(t.Buf.ToArray())
    End Sub
    Public Sub Message(isError As Boolean, number As Integer, cls As Integer, text As String, Optional state As Integer = 1)
        Dim t As New TdsOut
        t.I32(number) : t.B(state) : t.B(cls) : t.UsVarchar(text) : t.BVarchar("TDSSTANDIN") : t.BVarchar("") : t.I32(1)
        B(If(isError, &HAA, &HAB)) : U16(CInt(t.Buf.Length)) : Bytes(t.Buf.ToArray())
    End Sub
    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        B(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub
    Public Sub LoginAck(tdsVersion As UInteger)
        Dim t As New TdsOut
        t.B(1)
        t.B(CInt(tdsVersion >> 24)) : t.B(CInt(tdsVersion >> 16)) : t.B(CInt(tdsVersion >> 8)) : t.B(CInt(tdsVersion))
        t.BVarchar("Microsoft SQL Server")
        t.B(15) : t.B(0) : t.B(&H7) : t.B(&HD0)
        B(&HAD) : U16(CInt(t.Buf.Length)) : Bytes(t.Buf.ToArray())
    End Sub

    Public Sub Send(s As Stream, packetSize As Integer, Optional type As Byte = 4)
        Dim data = Buf.ToArray()
        Dim max = Math.Max(512, packetSize) - 8
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim h(7) As Byte
            h(0) = type : h(1) = CByte(If(last, 1, 0))
            h(2) = CByte((n + 8) >> 8) : h(3) = CByte((n + 8) And &HFF)
            ' Header bytes 4 and 5, the SPID, are always zero in this stub; a real TDS server puts
            ' the session's server process id there in every packet it sends.
            h(6) = CByte(id And &HFF)
            s.Write(h, 0, 8)
            s.Write(data, pos, n)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        s.Flush()
        Buf.SetLength(0)
    End Sub

    Public Shared Function ReadMessage(s As Stream) As TdsMessage
        Dim m As New TdsMessage
        Dim all As New MemoryStream
        Dim h(7) As Byte
        Do
            If Not ReadFull(s, h, 8) Then Return Nothing
            m.Type = h(0) : m.Status = m.Status Or h(1)
            Dim len = (CInt(h(2)) << 8) Or h(3)
            Dim body(len - 9) As Byte
            If len > 8 AndAlso Not ReadFull(s, body, len - 8) Then Return Nothing
            all.Write(body, 0, len - 8)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        m.Data = all.ToArray()
        Return m
    End Function

    Private Shared Function ReadFull(s As Stream, b As Byte(), n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim r = s.Read(b, got, n - got)
            If r <= 0 Then Return False
            got += r
        End While
        Return True
    End Function
End Class

' Reads values from a request payload.
Public Class TdsIn
    Public ReadOnly D As Byte()
    Public P As Integer
    Public Sub New(d As Byte(), Optional p As Integer = 0)
        Me.D = d : Me.P = p
    End Sub
    Public ReadOnly Property Eof As Boolean
        Get
            Return P >= D.Length
        End Get
    End Property
    Public Function B() As Integer
        P += 1 : Return D(P - 1)
    End Function
    Public Function U16() As Integer
        Dim v = BitConverter.ToUInt16(D, P) : P += 2 : Return v
    End Function
    Public Function I32() As Integer
        Dim v = BitConverter.ToInt32(D, P) : P += 4 : Return v
    End Function
    Public Function U32() As UInteger
        Dim v = BitConverter.ToUInt32(D, P) : P += 4 : Return v
    End Function
    Public Function I64() As Long
        Dim v = BitConverter.ToInt64(D, P) : P += 8 : Return v
    End Function
    Public Function Take(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(D, P, r, 0, n) : P += n : Return r
    End Function
    Public Function BVarchar() As String
        Dim n = B() : Dim s = Encoding.Unicode.GetString(D, P, n * 2) : P += n * 2 : Return s
    End Function
    Public Function Plp() As Byte()
        Dim total = CULng(BitConverter.ToUInt64(D, P)) : P += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(D, P, n) : P += n
        Loop
        Return ms.ToArray()
    End Function
    Public Function UnicodeAt(off As Integer, chars As Integer) As String
        Return Encoding.Unicode.GetString(D, off, chars * 2)
    End Function
End Class
