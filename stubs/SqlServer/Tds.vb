' Stand-in for SQL Server: TDS wire format — packets, token writing, RPC parameter decoding.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports NpgsqlTypes

' One typed value: an RPC parameter on its way to PostgreSQL.
Public Class PValue
    Public Value As Object
    Public Type As NpgsqlDbType
End Class

' A result column in TDS terms. Kind: int1 int2 int4 int8 bit dec f4 f8 str dt date time bin guid.
Public Class TCol
    Public Name As String, Kind As String, Scale As Integer
End Class

Public Class TdsWriter
    Public Buf As New MemoryStream()
    Public W As BinaryWriter
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS

    Public Sub New()
        W = New BinaryWriter(Buf)
    End Sub

    Public Sub BStr(s As String) ' B_VARCHAR
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsStr(s As String) ' US_VARCHAR
        W.Write(CUShort(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ' A token whose body is preceded by a USHORT length.
    Public Sub LenToken(type As Byte, body As Action(Of TdsWriter))
        Dim t As New TdsWriter() : body(t)
        W.Write(type) : W.Write(CUShort(t.Buf.Length)) : W.Write(t.Buf.ToArray())
    End Sub

    Public Sub EnvChange(type As Byte, newVal As String, oldVal As String)
        LenToken(&HE3, Sub(t)
                           t.W.Write(type) : t.BStr(newVal) : t.BStr(oldVal)
                       End Sub)
    End Sub

    Public Sub EnvBytes(type As Byte, newVal As Byte(), oldVal As Byte())
        LenToken(&HE3, Sub(t)
                           t.W.Write(type) : t.W.Write(CByte(newVal.Length)) : t.W.Write(newVal)
                           t.W.Write(CByte(oldVal.Length)) : t.W.Write(oldVal)
                       End Sub)
    End Sub

    ' DONE (FD), DONEPROC (FE), DONEINPROC (FF). Status: 1 more, 2 error, 0x10 count, 0x20 attention.
    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(curCmd)) : W.Write(count)
    End Sub

    Public Sub ErrorToken(number As Integer, msg As String)
        LenToken(&HAA, Sub(t)
                           ' Every error goes out with severity 16 and state 1; SQL Server sends
                           ' each error's own severity and state.
                           t.W.Write(number) : t.W.Write(CByte(1)) : t.W.Write(CByte(16))
                           t.UsStr(If(msg.Length > 4000, msg.Substring(0, 4000), msg)) : t.BStr("STANDIN") : t.BStr("") : t.W.Write(1)
                       End Sub)
    End Sub

    Public Sub ColMetadata(cols As List(Of TCol))
        W.Write(CByte(&H81)) : W.Write(CUShort(cols.Count))
        For Each c In cols
            ' Every column is flagged nullable; SQL Server reports each column's real nullability.
            W.Write(0) : W.Write(CUShort(1)) ' user type, flags: nullable
            Select Case c.Kind
                Case "int1", "int2", "int4", "int8" : W.Write(CByte(&H26)) : W.Write(CByte(IntSize(c.Kind)))
                Case "bit" : W.Write(CByte(&H68)) : W.Write(CByte(1))
                ' Decimal columns always carry precision 38; SQL Server sends the declared
                ' precision.
                Case "dec" : W.Write(CByte(&H6A)) : W.Write(CByte(17)) : W.Write(CByte(38)) : W.Write(CByte(c.Scale))
                Case "f8" : W.Write(CByte(&H6D)) : W.Write(CByte(8))
                Case "f4" : W.Write(CByte(&H6D)) : W.Write(CByte(4))
                ' Every timestamp goes out as the 8-byte legacy datetime, and the time part is
                ' rounded to 1/300 s at the row-writing step; SQL Server sends datetime2 columns
                ' at their full precision.
                Case "dt" : W.Write(CByte(&H6F)) : W.Write(CByte(8))
                Case "date" : W.Write(CByte(&H28))
                ' Every time column goes out as time(7); SQL Server sends the declared scale.
                Case "time" : W.Write(CByte(&H29)) : W.Write(CByte(7))
                Case "guid" : W.Write(CByte(&H24)) : W.Write(CByte(16))
                Case "bin" : W.Write(CByte(&HA5)) : W.Write(CUShort(&HFFFF))
                ' Every other column goes out as nvarchar(max) with the fixed collation; SQL
                ' Server sends the column's own type, length and collation.
                Case Else : W.Write(CByte(&HE7)) : W.Write(CUShort(&HFFFF)) : W.Write(Collation)
            End Select
            BStr(c.Name)
        Next
    End Sub

    Private Shared Function IntSize(kind As String) As Integer
        Return If(kind = "int1", 1, If(kind = "int2", 2, If(kind = "int4", 4, 8)))
    End Function

    Public Sub Row(cols As List(Of TCol), vals As Object())
        W.Write(CByte(&HD1))
        For i = 0 To cols.Count - 1
            Dim c = cols(i), v = vals(i)
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                If c.Kind = "str" OrElse c.Kind = "bin" Then W.Write(-1L) Else W.Write(CByte(0))
                Continue For
            End If
            Select Case c.Kind
                Case "int1" : W.Write(CByte(1)) : W.Write(CByte(Convert.ToInt32(v) And 255))
                Case "int2" : W.Write(CByte(2)) : W.Write(Convert.ToInt16(v))
                Case "int4" : W.Write(CByte(4)) : W.Write(Convert.ToInt32(v))
                Case "int8" : W.Write(CByte(8)) : W.Write(Convert.ToInt64(v))
                Case "bit" : W.Write(CByte(1)) : W.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
                Case "dec"
                    Dim d = CDec(v), bits = Decimal.GetBits(d), sc = (bits(3) >> 16) And 255
                    Dim m As New BigInteger(New Byte() {}.Concat(BitConverter.GetBytes(bits(0))).Concat(BitConverter.GetBytes(bits(1))).Concat(BitConverter.GetBytes(bits(2))).Concat({0}).ToArray())
                    m *= BigInteger.Pow(10, Math.Max(0, c.Scale - sc))
                    If sc > c.Scale Then m /= BigInteger.Pow(10, sc - c.Scale)
                    Dim b = m.ToByteArray() : Array.Resize(b, 16)
                    W.Write(CByte(17)) : W.Write(CByte(If(d < 0, 0, 1))) : W.Write(b)
                Case "f8" : W.Write(CByte(8)) : W.Write(Convert.ToDouble(v))
                Case "f4" : W.Write(CByte(4)) : W.Write(Convert.ToSingle(v))
                Case "dt"
                    Dim dt = CDate(v), days = (dt.Date - New DateTime(1900, 1, 1)).Days
                    W.Write(CByte(8)) : W.Write(days) : W.Write(Math.Min(25919999, CInt(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3))))
                Case "date"
                    Dim days = CInt((CDate(v).Date - DateTime.MinValue).TotalDays)
                    W.Write(CByte(3)) : W.Write(BitConverter.GetBytes(days), 0, 3)
                Case "time"
                    W.Write(CByte(5)) : W.Write(BitConverter.GetBytes(CType(v, TimeSpan).Ticks), 0, 5)
                Case "guid" : W.Write(CByte(16)) : W.Write(CType(v, Guid).ToByteArray())
                Case Else
                    Dim b = If(c.Kind = "bin", CType(v, Byte()), Encoding.Unicode.GetBytes(Fmt(v)))
                    W.Write(CLng(b.Length))
                    If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                    W.Write(0)
            End Select
        Next
    End Sub

    Private Shared Function Fmt(v As Object) As String
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

' Reads the fields of a request message.
Public Class TdsReader
    Public B As Byte(), P As Integer
    Public Sub New(b As Byte())
        Me.B = b
    End Sub
    Public Function U8() As Integer
        P += 1 : Return B(P - 1)
    End Function
    Public Function U16() As Integer
        P += 2 : Return BitConverter.ToUInt16(B, P - 2)
    End Function
    Public Function I32() As Integer
        P += 4 : Return BitConverter.ToInt32(B, P - 4)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte : Array.Copy(B, P, r, 0, n) : P += n : Return r
    End Function
    Public Function Str(chars As Integer) As String
        P += chars * 2 : Return Encoding.Unicode.GetString(B, P - chars * 2, chars * 2)
    End Function
    Public Sub SkipAllHeaders()
        P += BitConverter.ToInt32(B, P)
    End Sub

    ' Partially length-prefixed bytes: ULONGLONG total (all ones = NULL), chunks, zero terminator.
    Public Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(B, P) : P += 8
        If total = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(B, P, n) : P += n
        Loop
        Return ms.ToArray()
    End Function

    ' One RPC parameter: name, status, TYPE_INFO, value.
    Public Function Param(ByRef name As String) As PValue
        name = Str(U8()) : U8()
        Dim type = U8(), r As New PValue(), len As Integer, scale As Integer
        Select Case type
            Case &H30, &H34, &H38, &H7F, &H32, &H3E, &H3B, &H3D, &H3C, &H7A, &H3A ' fixed length
                len = If(type = &H30 OrElse type = &H32, 1, If(type = &H34, 2, If(type = &H38 OrElse type = &H3B OrElse type = &H7A OrElse type = &H3A, 4, 8)))
                type = If(type = &H32, &H68, If(type = &H3E OrElse type = &H3B, &H6D, If(type = &H3D OrElse type = &H3A, &H6F, If(type = &H3C OrElse type = &H7A, &H6E, &H26))))
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : U8() : len = U8()
            Case &H6A, &H6C : U8() : U8() : scale = U8() : len = U8()
            Case &H28 : len = U8()
            Case &H29, &H2A, &H2B : scale = U8() : len = U8()
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = U16()
                If type <> &HA5 AndAlso type <> &HAD Then P += 5
                Dim raw As Byte()
                If max = &HFFFF Then
                    raw = Plp()
                Else
                    Dim n = U16() : raw = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                Return Text(type, raw)
            Case &H63, &H23, &H22
                I32() : If type <> &H22 Then P += 5
                Dim n = I32()
                Return Text(If(type = &H22, &HA5, If(type = &H63, &HE7, &HA7)), If(n = -1, Nothing, Bytes(n)))
            Case Else
                ' Any other type, such as xml or a table-valued parameter, throws here and ends
                ' the connection; SQL Server accepts these types.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
        r.Type = Scalar(type, len, Nothing, 0).Type
        r.Value = If(len = 0, DBNull.Value, Scalar(type, len, Bytes(len), scale).Value)
        Return r
    End Function

    Private Shared Function Text(type As Integer, raw As Byte()) As PValue
        Dim r As New PValue()
        If type = &HA5 OrElse type = &HAD Then
            r.Type = NpgsqlDbType.Bytea : r.Value = If(raw, CObj(DBNull.Value))
        Else
            r.Type = NpgsqlDbType.Citext
            ' The collation sent with varchar data was skipped, and the bytes are always read as
            ' Latin-1; SQL Server decodes them with the collation's code page.
            r.Value = If(raw Is Nothing, DBNull.Value, CObj(If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Encoding.Latin1).GetString(raw)))
        End If
        Return r
    End Function

    Private Shared Function Scalar(type As Integer, len As Integer, d As Byte(), scale As Integer) As PValue
        Dim r As New PValue()
        Select Case type
            Case &H26
                r.Type = If(len <= 2, NpgsqlDbType.Smallint, If(len = 4, NpgsqlDbType.Integer, NpgsqlDbType.Bigint))
                If d IsNot Nothing Then r.Value = If(len = 1, CShort(d(0)), If(len = 2, BitConverter.ToInt16(d, 0), If(len = 4, CObj(BitConverter.ToInt32(d, 0)), BitConverter.ToInt64(d, 0))))
            Case &H68 : r.Type = NpgsqlDbType.Smallint : If d IsNot Nothing Then r.Value = CShort(If(d(0) <> 0, 1, 0))
            Case &H6D
                r.Type = If(len = 4, NpgsqlDbType.Real, NpgsqlDbType.Double)
                If d IsNot Nothing Then r.Value = If(len = 4, CObj(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
            Case &H6E
                r.Type = NpgsqlDbType.Numeric
                If d IsNot Nothing Then r.Value = If(len = 4, BitConverter.ToInt32(d, 0), (CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4)) / 10000D
            Case &H6F
                r.Type = NpgsqlDbType.Timestamp
                If d IsNot Nothing Then r.Value = If(len = 4, New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2)),
                    New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) / 0.3)))
            Case &H6A, &H6C
                r.Type = NpgsqlDbType.Numeric
                If d IsNot Nothing Then
                    Dim mb(15) As Byte : Array.Copy(d, 1, mb, 0, len - 1)
                    r.Value = New Decimal(BitConverter.ToInt32(mb, 0), BitConverter.ToInt32(mb, 4), BitConverter.ToInt32(mb, 8), d(0) = 0, CByte(scale))
                End If
            Case &H24 : r.Type = NpgsqlDbType.Uuid : If d IsNot Nothing Then r.Value = New Guid(d)
            Case &H28 : r.Type = NpgsqlDbType.Date : If d IsNot Nothing Then r.Value = DateTime.MinValue.AddDays(Days(d, 0))
            Case &H29 : r.Type = NpgsqlDbType.Time : If d IsNot Nothing Then r.Value = New TimeSpan(Ticks(d, len, scale))
            Case &H2A, &H2B
                r.Type = If(type = &H2A, NpgsqlDbType.Timestamp, NpgsqlDbType.TimestampTz)
                If d IsNot Nothing Then
                    Dim tl = If(type = &H2A, len - 3, len - 5)
                    Dim v = DateTime.MinValue.AddDays(Days(d, tl)).AddTicks(Ticks(d, tl, scale))
                    r.Value = If(type = &H2A, v, DateTime.SpecifyKind(v, DateTimeKind.Utc))
                End If
        End Select
        Return r
    End Function

    Private Shared Function Days(d As Byte(), at As Integer) As Integer
        Return d(at) Or (CInt(d(at + 1)) << 8) Or (CInt(d(at + 2)) << 16)
    End Function

    Private Shared Function Ticks(d As Byte(), len As Integer, scale As Integer) As Long
        Dim v As Long = 0
        For i = len - 1 To 0 Step -1
            v = (v << 8) Or d(i)
        Next
        Return v * CLng(Math.Pow(10, 7 - scale))
    End Function
End Class
