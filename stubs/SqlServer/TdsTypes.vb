' Stand-in for Microsoft SQL Server (not served here): TDS data types and the token writer of the
' stand-in server (MS-TDS TYPE_INFO, values, COLMETADATA/ROW/DONE/ERROR/ENVCHANGE/RETURNVALUE...).
Imports System.Globalization
Imports System.Text

''' <summary>One TDS TYPE_INFO: type byte, length (&HFFFF = PLP, "max"), precision, scale, collation.</summary>
Public Class TdsType
    Public Const INTN As Byte = &H26, BITN As Byte = &H68, FLTN As Byte = &H6D, MONEYN As Byte = &H6E
    Public Const DATETIMN As Byte = &H6F, DECIMALN As Byte = &H6A, NUMERICN As Byte = &H6C, GUIDTYPE As Byte = &H24
    Public Const DATEN As Byte = &H28, TIMEN As Byte = &H29, DATETIME2N As Byte = &H2A, DATETIMEOFFSETN As Byte = &H2B
    Public Const BIGVARBIN As Byte = &HA5, BIGVARCHR As Byte = &HA7, BIGBINARY As Byte = &HAD, BIGCHAR As Byte = &HAF
    Public Const NVARCHAR As Byte = &HE7, NCHAR As Byte = &HEF, TEXTTYPE As Byte = &H23, NTEXT As Byte = &H63, IMAGE As Byte = &H22
    Public Const PLP As Integer = &HFFFF

    Public Shared ReadOnly DefaultCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Epoch1900 As New DateTime(1900, 1, 1)
    ''' <summary>
    ''' Non-Unicode character data (varchar, char, text) is always read and written as Latin-1 here,
    ''' and the collation bytes are ignored. SQL Server instead uses the code page that the
    ''' collation names.
    ''' </summary>
    Private Shared ReadOnly Latin As Encoding = Encoding.GetEncoding(28591)

    Public Code As Byte
    Public Size As Integer
    Public Prec As Byte
    Public Scale As Byte
    Public Collation As Byte() = DefaultCollation

    Public Sub New(code_ As Byte, size_ As Integer, Optional prec_ As Byte = 0, Optional scale_ As Byte = 0)
        Code = code_ : Size = size_ : Prec = prec_ : Scale = scale_
    End Sub

    Public Shared Function Read(r As BinaryReader) As TdsType
        Dim t As New TdsType(r.ReadByte(), 0)
        Select Case t.Code
            Case &H30, &H32 : t.Size = 1
            Case &H34 : t.Size = 2
            Case &H38, &H3A, &H3B, &H7A : t.Size = 4
            Case &H3C, &H3D, &H3E, &H7F : t.Size = 8
            Case INTN, BITN, FLTN, MONEYN, DATETIMN, GUIDTYPE : t.Size = r.ReadByte()
            Case DECIMALN, NUMERICN : t.Size = r.ReadByte() : t.Prec = r.ReadByte() : t.Scale = r.ReadByte()
            Case DATEN : t.Size = 3
            Case TIMEN, DATETIME2N, DATETIMEOFFSETN : t.Scale = r.ReadByte()
            Case BIGVARBIN, BIGBINARY : t.Size = r.ReadUInt16()
            Case BIGVARCHR, BIGCHAR, NVARCHAR, NCHAR : t.Size = r.ReadUInt16() : t.Collation = r.ReadBytes(5)
            Case TEXTTYPE, NTEXT : t.Size = r.ReadInt32() : t.Collation = r.ReadBytes(5)
            Case IMAGE : t.Size = r.ReadInt32()
            ' Any type byte not listed here throws. That includes parameter types such as xml or
            ' sql_variant, which SQL Server accepts.
            Case Else : Throw New NotSupportedException("TDS type 0x" & t.Code.ToString("X2") & " is not supported")
        End Select
        Return t
    End Function

    ''' <summary>Reads one value of this type (an RPC parameter) as a .NET value or DBNull.</summary>
    Public Function ReadValue(r As BinaryReader) As Object
        Select Case Code
            Case &H30 : Return CInt(r.ReadByte())
            Case &H32 : Return r.ReadByte() <> 0
            Case &H34 : Return r.ReadInt16()
            Case &H38 : Return r.ReadInt32()
            Case &H7F : Return r.ReadInt64()
            Case &H3B : Return r.ReadSingle()
            Case &H3E : Return r.ReadDouble()
            Case &H3D : Return ReadDateTime(r, 8)
            Case &H3A : Return ReadDateTime(r, 4)
            Case &H3C : Return ReadMoney(r, 8)
            Case &H7A : Return ReadMoney(r, 4)
        End Select
        Select Case Code
            Case INTN, BITN, FLTN, MONEYN, DATETIMN, GUIDTYPE, DECIMALN, NUMERICN, DATEN, TIMEN, DATETIME2N, DATETIMEOFFSETN
                Dim len As Integer = r.ReadByte()
                If len = 0 Then Return DBNull.Value
                Select Case Code
                    Case INTN
                        Select Case len
                            Case 1 : Return CInt(r.ReadByte())
                            Case 2 : Return r.ReadInt16()
                            Case 4 : Return r.ReadInt32()
                            Case Else : Return r.ReadInt64()
                        End Select
                    Case BITN : Return r.ReadByte() <> 0
                    Case FLTN : If len = 4 Then Return CDbl(r.ReadSingle()) Else Return r.ReadDouble()
                    Case MONEYN : Return ReadMoney(r, len)
                    Case DATETIMN : Return ReadDateTime(r, len)
                    Case GUIDTYPE : Return New Guid(r.ReadBytes(16))
                    Case DECIMALN, NUMERICN
                        Dim positive As Boolean = r.ReadByte() <> 0
                        Dim b(15) As Byte
                        Array.Copy(r.ReadBytes(len - 1), b, len - 1)
                        Return New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), Not positive, Scale)
                    Case DATEN
                        Return New DateTime(1, 1, 1).AddDays(ReadUInt24(r))
                    Case Else
                        Dim timeLen As Integer = If(Scale <= 2, 3, If(Scale <= 4, 4, 5))
                        Dim tb(7) As Byte
                        Array.Copy(r.ReadBytes(timeLen), tb, timeLen)
                        Dim ticks As Long = BitConverter.ToInt64(tb, 0) * CLng(Math.Pow(10, 7 - Scale))
                        If Code = TIMEN Then Return New TimeSpan(ticks)
                        Dim d As DateTime = New DateTime(1, 1, 1).AddDays(ReadUInt24(r)).AddTicks(ticks)
                        ' The offset minutes are added, and a plain DateTime comes back with the
                        ' offset dropped. SQL Server keeps the offset as part of the value, which
                        ' a client reads as a DateTimeOffset.
                        If Code = DATETIMEOFFSETN Then d = d.AddMinutes(r.ReadInt16())
                        Return d
                End Select
            Case BIGVARBIN, BIGBINARY, BIGVARCHR, BIGCHAR, NVARCHAR, NCHAR
                Dim bytes As Byte()
                If Size = PLP Then
                    bytes = ReadPlp(r)
                Else
                    Dim len As Integer = r.ReadUInt16()
                    bytes = If(len = &HFFFF, Nothing, r.ReadBytes(len))
                End If
                Return Decode(bytes)
            Case TEXTTYPE, NTEXT, IMAGE
                Dim ptrLen As Integer = r.ReadByte()
                If ptrLen = 0 Then Return DBNull.Value
                r.ReadBytes(ptrLen + 8)
                Return Decode(r.ReadBytes(r.ReadInt32()))
        End Select
        Throw New NotSupportedException("TDS type 0x" & Code.ToString("X2"))
    End Function

    Private Function Decode(bytes As Byte()) As Object
        If bytes Is Nothing Then Return DBNull.Value
        Select Case Code
            Case NVARCHAR, NCHAR, NTEXT : Return Encoding.Unicode.GetString(bytes)
            Case BIGVARCHR, BIGCHAR, TEXTTYPE : Return Latin.GetString(bytes)
            Case Else : Return bytes
        End Select
    End Function

    Private Shared Function ReadUInt24(r As BinaryReader) As Integer
        Dim b = r.ReadBytes(3)
        Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Byte()
        Dim total As ULong = r.ReadUInt64()
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim chunk As Integer = CInt(r.ReadUInt32())
            If chunk = 0 Then Exit Do
            ms.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function ReadMoney(r As BinaryReader, len As Integer) As Decimal
        If len = 4 Then Return r.ReadInt32() / 10000D
        Dim hi As Long = r.ReadInt32()
        Dim lo As Long = r.ReadUInt32()
        Return ((hi << 32) Or lo) / 10000D
    End Function

    Private Shared Function ReadDateTime(r As BinaryReader, len As Integer) As DateTime
        If len = 4 Then
            Dim days As Integer = r.ReadUInt16()
            Return Epoch1900.AddDays(days).AddMinutes(r.ReadUInt16())
        End If
        Dim d As Integer = r.ReadInt32()
        Dim ticks As Long = r.ReadUInt32()
        Return Epoch1900.AddDays(d).AddTicks(CLng(Math.Round(ticks * 10000000.0 / 300.0)))
    End Function

    Public Sub WriteInfo(w As BinaryWriter)
        w.Write(Code)
        Select Case Code
            Case INTN, BITN, FLTN, MONEYN, DATETIMN, GUIDTYPE : w.Write(CByte(Size))
            Case DECIMALN, NUMERICN : w.Write(CByte(17)) : w.Write(If(Prec = 0, CByte(38), Prec)) : w.Write(Scale)
            Case DATEN
            Case TIMEN, DATETIME2N, DATETIMEOFFSETN : w.Write(Scale)
            Case BIGVARBIN, BIGBINARY : w.Write(CUShort(Size))
            Case BIGVARCHR, BIGCHAR, NVARCHAR, NCHAR : w.Write(CUShort(Size)) : w.Write(Collation)
            Case Else : Throw New NotSupportedException("TDS type 0x" & Code.ToString("X2"))
        End Select
    End Sub

    Public Shared Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse IsDBNull(v)
    End Function

    Public Shared Function ToDate(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CType(v, DateTime)
        Return DateTime.Parse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ToText(v As Object) As String
        If TypeOf v Is DateTime Then Return SqlEngine.DateText(CType(v, DateTime))
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Public Sub WriteValue(w As BinaryWriter, v As Object)
        Dim isNull_ As Boolean = IsNull(v)
        Select Case Code
            Case INTN
                If isNull_ Then w.Write(CByte(0)) : Return
                Dim n As Long = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                w.Write(CByte(Size))
                Select Case Size
                    Case 1 : w.Write(CByte(n And &HFF))
                    Case 2 : w.Write(CShort(n))
                    Case 4 : w.Write(CInt(n))
                    Case Else : w.Write(n)
                End Select
            Case BITN
                If isNull_ Then w.Write(CByte(0)) : Return
                w.Write(CByte(1)) : w.Write(If(Convert.ToBoolean(v, CultureInfo.InvariantCulture), CByte(1), CByte(0)))
            Case FLTN
                If isNull_ Then w.Write(CByte(0)) : Return
                w.Write(CByte(Size))
                If Size = 4 Then w.Write(Convert.ToSingle(v, CultureInfo.InvariantCulture)) Else w.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
            Case MONEYN
                If isNull_ Then w.Write(CByte(0)) : Return
                Dim m As Long = CLng(Decimal.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture) * 10000D))
                w.Write(CByte(Size))
                If Size = 4 Then w.Write(CInt(m)) Else w.Write(CInt(m >> 32)) : w.Write(CUInt(m And &HFFFFFFFFL))
            Case DECIMALN, NUMERICN
                If isNull_ Then w.Write(CByte(0)) : Return
                Dim d As Decimal = Convert.ToDecimal(v, CultureInfo.InvariantCulture)
                Dim scaled As Decimal = Decimal.Truncate(Decimal.Round(d, Scale) * CDec(Math.Pow(10, Scale)))
                Dim bits = Decimal.GetBits(Math.Abs(scaled))
                w.Write(CByte(17)) : w.Write(If(d < 0, CByte(0), CByte(1)))
                w.Write(bits(0)) : w.Write(bits(1)) : w.Write(bits(2)) : w.Write(0)
            Case DATETIMN
                If isNull_ Then w.Write(CByte(0)) : Return
                Dim d As DateTime = ToDate(v)
                Dim days As Integer = CInt((d.Date - Epoch1900).TotalDays)
                Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / 10000000.0))
                If ticks >= 25920000 Then ticks = 25919999
                w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
            Case DATEN
                If isNull_ Then w.Write(CByte(0)) : Return
                w.Write(CByte(3)) : WriteUInt24(w, CInt((ToDate(v).Date - New DateTime(1, 1, 1)).TotalDays))
            Case DATETIME2N
                If isNull_ Then w.Write(CByte(0)) : Return
                Dim d As DateTime = ToDate(v)
                Dim timeLen As Integer = If(Scale <= 2, 3, If(Scale <= 4, 4, 5))
                Dim units As Long = d.TimeOfDay.Ticks \ CLng(Math.Pow(10, 7 - Scale))
                w.Write(CByte(timeLen + 3))
                w.Write(BitConverter.GetBytes(units), 0, timeLen)
                WriteUInt24(w, CInt((d.Date - New DateTime(1, 1, 1)).TotalDays))
            Case GUIDTYPE
                If isNull_ Then w.Write(CByte(0)) : Return
                w.Write(CByte(16)) : w.Write(New Guid(ToText(v)).ToByteArray())
            Case NVARCHAR, NCHAR, BIGVARCHR, BIGCHAR, BIGVARBIN, BIGBINARY
                Dim bytes As Byte() = Nothing
                If Not isNull_ Then
                    Select Case Code
                        Case NVARCHAR, NCHAR : bytes = Encoding.Unicode.GetBytes(ToText(v))
                        Case BIGVARCHR, BIGCHAR : bytes = Latin.GetBytes(ToText(v))
                        Case Else : bytes = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(ToText(v)))
                    End Select
                End If
                If Size = PLP Then
                    If bytes Is Nothing Then w.Write(ULong.MaxValue) : Return
                    w.Write(CULng(bytes.Length))
                    If bytes.Length > 0 Then w.Write(CUInt(bytes.Length)) : w.Write(bytes)
                    w.Write(0UI)
                Else
                    If bytes Is Nothing Then w.Write(CUShort(&HFFFF)) : Return
                    w.Write(CUShort(bytes.Length)) : w.Write(bytes)
                End If
            ' Time and datetimeoffset values, and the text, ntext and image types, are not handled
            ' here and throw. SQL Server can return all of them in rows and output parameters.
            Case Else
                Throw New NotSupportedException("TDS type 0x" & Code.ToString("X2"))
        End Select
    End Sub

    Private Shared Sub WriteUInt24(w As BinaryWriter, n As Integer)
        w.Write(CByte(n And &HFF)) : w.Write(CByte((n >> 8) And &HFF)) : w.Write(CByte((n >> 16) And &HFF))
    End Sub
End Class

''' <summary>Builds the tokens of one server response; TdsSession cuts it into packets.</summary>
Public Class TdsWriter
    Public ReadOnly Buf As New MemoryStream
    Public ReadOnly W As New BinaryWriter(Buf)

    Public Const TOKEN_DONE As Byte = &HFD, TOKEN_DONEPROC As Byte = &HFE, TOKEN_DONEINPROC As Byte = &HFF

    Public Sub BVarChar(s As String)
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarChar(s As String)
        W.Write(CUShort(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose body starts with its USHORT length.</summary>
    Private Sub Token(type As Byte, body As TdsWriter)
        Dim b = body.Buf.ToArray()
        W.Write(type) : W.Write(CUShort(b.Length)) : W.Write(b)
    End Sub

    Public Sub Done(token As Byte, status As Integer, count As Long)
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(0)) : W.Write(CULng(count))
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Integer, message As String, Optional state As Integer = 1)
        Dim b As New TdsWriter
        b.W.Write(number) : b.W.Write(CByte(state)) : b.W.Write(CByte(severity))
        ' Every error carries the fixed server name shown, an empty procedure name and line number
        ' 1. SQL Server fills in its own instance name, the procedure and the line of the failing
        ' statement.
        b.UsVarChar(message) : b.BVarChar("SQLSTANDIN") : b.BVarChar("") : b.W.Write(1)
        Token(&HAA, b)
    End Sub

    Public Sub EnvChangeString(type As Byte, newValue As String, oldValue As String)
        Dim b As New TdsWriter
        b.W.Write(type) : b.BVarChar(newValue) : b.BVarChar(oldValue)
        Token(&HE3, b)
    End Sub

    Public Sub EnvChangeBytes(type As Byte, newValue As Byte(), oldValue As Byte())
        Dim b As New TdsWriter
        b.W.Write(type)
        b.W.Write(CByte(newValue.Length)) : b.W.Write(newValue)
        b.W.Write(CByte(oldValue.Length)) : b.W.Write(oldValue)
        Token(&HE3, b)
    End Sub

    Public Sub LoginAck(tdsVersion As UInteger)
        Dim b As New TdsWriter
        b.W.Write(CByte(1))
        b.W.Write(CByte(tdsVersion >> 24)) : b.W.Write(CByte((tdsVersion >> 16) And &HFF)) : b.W.Write(CByte((tdsVersion >> 8) And &HFF)) : b.W.Write(CByte(tdsVersion And &HFF))
        b.BVarChar("Microsoft SQL Server")
        b.W.Write(New Byte() {11, 0, &HB, &HB8})
        Token(&HAD, b)
    End Sub

    Public Sub ColMetadata(rs As ResultSet)
        W.Write(CByte(&H81)) : W.Write(CUShort(rs.Columns.Count))
        For Each c In rs.Columns
            W.Write(0UI)
            Dim flags As Integer = If(c.Nullable, 1, 0) Or If(c.BaseTable <> "", 8, 0) Or If(c.Identity, &H10, 0)
            W.Write(CUShort(flags))
            c.Type.WriteInfo(W)
            BVarChar(c.Name)
        Next
    End Sub

    ''' <summary>Browse-mode tokens (SET NO_BROWSETABLE ON): base tables and, per column, table, key, hidden.</summary>
    Public Sub TabNameAndColInfo(rs As ResultSet)
        Dim tables As New List(Of String)
        For Each c In rs.Columns
            If c.BaseTable <> "" AndAlso Not tables.Contains(c.BaseTable) Then tables.Add(c.BaseTable)
        Next
        Dim b As New TdsWriter
        For Each t In tables
            b.W.Write(CByte(1)) : b.UsVarChar(t)
        Next
        Token(&HA4, b)
        b = New TdsWriter
        For i As Integer = 0 To rs.Columns.Count - 1
            Dim c = rs.Columns(i)
            b.W.Write(CByte(i + 1))
            b.W.Write(CByte(If(c.BaseTable = "", 0, tables.IndexOf(c.BaseTable) + 1)))
            Dim different As Boolean = c.BaseColumn <> "" AndAlso c.BaseColumn <> c.Name
            Dim status As Integer = If(c.BaseTable = "", 4, 0) Or If(c.IsKey, 8, 0) Or If(c.Hidden, &H10, 0) Or If(different, &H20, 0)
            b.W.Write(CByte(status))
            If different Then b.BVarChar(c.BaseColumn)
        Next
        Token(&HA5, b)
    End Sub

    Public Sub Row(rs As ResultSet, values As Object())
        W.Write(CByte(&HD1))
        For i As Integer = 0 To rs.Columns.Count - 1
            rs.Columns(i).Type.WriteValue(W, values(i))
        Next
    End Sub

    Public Sub ReturnStatus(value As Integer)
        W.Write(CByte(&H79)) : W.Write(value)
    End Sub

    Public Sub ReturnValue(ordinal As Integer, name As String, type As TdsType, value As Object)
        W.Write(CByte(&HAC)) : W.Write(CUShort(ordinal)) : BVarChar(name) : W.Write(CByte(1))
        W.Write(0UI) : W.Write(CUShort(1))
        type.WriteInfo(W)
        type.WriteValue(W, value)
    End Sub
End Class
