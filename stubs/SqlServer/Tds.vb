' SQL Server stand-in: one client connection speaking TDS 7.4 (PRELOGIN without encryption, LOGIN7,
' SQL batches, RPC calls with OUTPUT parameters), answered from the SQLite-backed Database.
Imports System.Net.Sockets
Imports System.Globalization

Public Class TdsSession
    Private Const Collation As String = "0904D00034"
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly catalog As Catalog
    Private database As Database
    Private packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal catalog As Catalog)
        Me.client = client
        Me.stream = client.GetStream()
        Me.catalog = catalog
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Dim response As New TokenWriter
                Select Case type
                    Case &H12 : Prelogin(response)
                    Case &H10 : Login(message, response)
                    Case &H1 : Batch(message, response)
                    Case &H3 : Rpc(message, response)
                    Case &H6 : response.Done(&HFE, &H20, 0)
                    Case Else : response.Done(&HFD, 0, 0)
                End Select
                Send(response.ToArray())
            Loop
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub

    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        Loop
        Return buffer
    End Function

    ''' <summary>Joins packets until the end-of-message status bit; Nothing when the client leaves.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header As Byte() = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim data As Byte() = ReadExactly(length - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Sub Send(ByVal data As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

    Private Sub Prelogin(ByVal response As TokenWriter)
        ' Options: version, encryption (2 = not supported), instance (0 = ok), thread id, MARS off.
        Dim options As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim ids As Byte() = {0, 1, 2, 3, 4}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            response.Byte1(ids(i)) : response.WordBE(offset) : response.WordBE(options(i).Length)
            offset += options(i).Length
        Next
        response.Byte1(&HFF)
        For Each opt As Byte() In options
            response.Bytes(opt)
        Next
    End Sub

    Private Shared Function LoginString(ByVal message As Byte(), ByVal at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(message, at)
        Dim length As Integer = BitConverter.ToUInt16(message, at + 2)
        Return Encoding.Unicode.GetString(message, offset, length * 2)
    End Function

    Private Sub Login(ByVal message As Byte(), ByVal response As TokenWriter)
        Dim version As Byte() = {message(7), message(6), message(5), message(4)}
        Dim requestedSize As Integer = BitConverter.ToInt32(message, 8)
        ' The user name and password in the LOGIN7 record are never read, so any credentials get
        ' in, unlike SQL Server, which authenticates the login and refuses a bad one with error
        ' 18456.
        Dim name As String = LoginString(message, 68)
        database = catalog.Find(name)
        If database Is Nothing Then
            response.ErrorToken(4060, 11, "Cannot open database """ & name & """ requested by the login. The login failed.")
            response.Done(&HFD, 2, 0)
            Return
        End If
        If String.IsNullOrEmpty(name) Then name = "master"
        response.EnvChange(1, name, "master")
        response.EnvChangeBytes(7, Convert.FromHexString(Collation))
        response.LoginAck(version)
        ' Any requested size from 512 up is taken with no upper limit, where SQL Server caps the
        ' packet size at 32767 bytes.
        If requestedSize >= 512 Then packetSize = requestedSize
        response.EnvChange(4, packetSize.ToString(), "4096")
        response.Done(&HFD, 0, 0)
    End Sub

    Private Shared Function SkipAllHeaders(ByVal message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    Private Sub Batch(ByVal message As Byte(), ByVal response As TokenWriter)
        Dim start As Integer = SkipAllHeaders(message)
        Dim sql As String = Encoding.Unicode.GetString(message, start, message.Length - start)
        Try
            Dim results As List(Of StatementResult) = database.ExecuteBatch(sql, Nothing)
            For i As Integer = 0 To results.Count - 1
                response.Result(results(i), &HFD, i < results.Count - 1)
            Next
            If results.Count = 0 Then response.Done(&HFD, 0, 0)
        Catch ex As SqlServerError
            response.ErrorToken(ex.Number, ex.Severity, ex.Message)
            response.Done(&HFD, 2, 0)
        End Try
    End Sub

    Private Sub Rpc(ByVal message As Byte(), ByVal response As TokenWriter)
        Dim reader As New TokenReader(message, SkipAllHeaders(message))
        Dim nameLength As Integer = reader.Word()
        Dim procedure As String
        If nameLength = &HFFFF Then
            ' Only the procedure ID of sp_executesql is recognised; any other well-known ID, such
            ' as that of sp_prepare or sp_prepexec, gives an empty name, where SQL Server runs
            ' that system procedure.
            procedure = If(reader.Word() = 10, "sp_executesql", "")
        Else
            procedure = reader.UnicodeString(nameLength)
        End If
        reader.Word()
        Dim parameters As New List(Of RpcParameter)
        Do While reader.Position < message.Length
            If message(reader.Position) >= &H80 AndAlso message(reader.Position) <> &HFF Then Exit Do
            parameters.Add(reader.Parameter())
        Loop
        Try
            Dim results As List(Of StatementResult)
            If procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' The second argument, the parameter declaration, is skipped, so values are bound
                ' as the client typed them and are not checked or converted against declared types
                ' as SQL Server does.
                For Each p As RpcParameter In parameters.Skip(2)
                    values(p.Name) = p.Value
                Next
                ' No values are copied back after sp_executesql, so its OUTPUT parameters return
                ' the values the client sent rather than what the statement assigned.
                results = database.ExecuteBatch(CStr(parameters(0).Value), values)
            Else
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For Each p As RpcParameter In parameters
                    values(p.Name) = p.Value
                Next
                results = database.ExecuteProcedure(procedure, values)
                For Each p As RpcParameter In parameters
                    p.Value = values(p.Name)
                Next
            End If
            For Each result As StatementResult In results
                response.Result(result, &HFF, True)
            Next
            ' The return status is always 0, where SQL Server returns the value of the procedure's
            ' RETURN statement.
            response.ReturnStatus(0)
            For i As Integer = 0 To parameters.Count - 1
                If parameters(i).IsOutput Then response.ReturnValue(i, parameters(i))
            Next
            response.Done(&HFE, 0, 0)
        Catch ex As SqlServerError
            response.ErrorToken(ex.Number, ex.Severity, ex.Message)
            response.Done(&HFE, 2, 0)
        End Try
    End Sub
End Class

''' <summary>A parameter of an RPC call, with the TYPE_INFO the client sent it as.</summary>
Public Class RpcParameter
    Public Name As String
    Public IsOutput As Boolean
    Public TypeInfo As Byte()
    Public Value As Object
End Class

''' <summary>Reads RPC parameters: name, status, TYPE_INFO and value.</summary>
Public Class TokenReader
    Private ReadOnly data As Byte()
    Public Position As Integer

    Public Sub New(ByVal data As Byte(), ByVal position As Integer)
        Me.data = data
        Me.Position = position
    End Sub

    Public Function Byte1() As Byte
        Position += 1
        Return data(Position - 1)
    End Function

    Public Function Word() As Integer
        Position += 2
        Return BitConverter.ToUInt16(data, Position - 2)
    End Function

    Public Function Take(ByVal count As Integer) As Byte()
        Dim part(count - 1) As Byte
        Array.Copy(data, Position, part, 0, count)
        Position += count
        Return part
    End Function

    Public Function UnicodeString(ByVal chars As Integer) As String
        Return Encoding.Unicode.GetString(Take(chars * 2))
    End Function

    Public Function Parameter() As RpcParameter
        Dim p As New RpcParameter
        p.Name = UnicodeString(Byte1())
        p.IsOutput = (Byte1() And 1) = 1
        Dim start As Integer = Position
        Dim type As Byte = Byte1()
        Dim maxLength As Integer = 0
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24, &H6E : maxLength = Byte1()
            Case &H6A, &H6C : maxLength = Byte1() : Byte1() : Byte1()
            Case &HE7, &HA7, &HEF, &HAF : maxLength = Word() : Take(5)
            Case &HA5, &HAD : maxLength = Word()
            Case &H30, &H32, &H34, &H38, &H7F, &H3E, &H3B, &H3D, &H3A, &H1F
            Case Else : Throw New SqlServerError(8016, 16, "The stand-in does not read TDS type 0x" & type.ToString("X2") & ".")
        End Select
        p.TypeInfo = New Byte(Position - start - 1) {}
        Array.Copy(data, start, p.TypeInfo, 0, p.TypeInfo.Length)
        p.Value = ReadValue(type, maxLength)
        Return p
    End Function

    Private Function ReadValue(ByVal type As Byte, ByVal maxLength As Integer) As Object
        Dim length As Integer
        Select Case type
            Case &H30 : length = 1
            Case &H32 : Return Byte1() <> 0
            Case &H34 : length = 2
            Case &H38 : length = 4
            Case &H7F : length = 8
            Case &H3E : Return BitConverter.ToDouble(Take(8), 0)
            Case &H3B : Return CDbl(BitConverter.ToSingle(Take(4), 0))
            Case &H3D : Return TdsDate(Take(8))
            Case &H1F : Return DBNull.Value
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim bytes As Byte() = If(maxLength = &HFFFF, Plp(), ShortBytes())
                If bytes Is Nothing Then Return DBNull.Value
                If type = &HA5 OrElse type = &HAD Then Return bytes
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes))
            Case Else
                length = Byte1()
                If length = 0 Then Return DBNull.Value
                Dim raw As Byte() = Take(length)
                Select Case type
                    Case &H68 : Return raw(0) <> 0
                    Case &H6D : Return If(length = 8, BitConverter.ToDouble(raw, 0), CDbl(BitConverter.ToSingle(raw, 0)))
                    Case &H6F : Return TdsDate(raw)
                    Case &H24 : Return New Guid(raw).ToString()
                    Case &H6A, &H6C
                        Dim magnitude(15) As Byte
                        Array.Copy(raw, 1, magnitude, 0, length - 1)
                        Dim value As Decimal = CDec(New System.Numerics.BigInteger(magnitude).ToString())
                        Return CDbl(If(raw(0) = 0, -value, value))
                End Select
                Return IntegerOf(raw)
        End Select
        Return IntegerOf(Take(length))
    End Function

    Private Shared Function IntegerOf(ByVal raw As Byte()) As Long
        Select Case raw.Length
            Case 1 : Return raw(0)
            Case 2 : Return BitConverter.ToInt16(raw, 0)
            Case 4 : Return BitConverter.ToInt32(raw, 0)
            Case Else : Return BitConverter.ToInt64(raw, 0)
        End Select
    End Function

    Private Shared Function TdsDate(ByVal raw As Byte()) As String
        Dim value As DateTime
        If raw.Length = 4 Then
            value = New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
        Else
            value = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(raw, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(raw, 4) * 10 / 3.0))
        End If
        Return value.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Private Function ShortBytes() As Byte()
        Dim length As Integer = Word()
        If length = &HFFFF Then Return Nothing
        Return Take(length)
    End Function

    Private Function Plp() As Byte()
        Dim total As ULong = BitConverter.ToUInt64(Take(8), 0)
        If total = ULong.MaxValue Then Return Nothing
        Dim bytes As New MemoryStream
        Do
            Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
            If chunk = 0 Then Exit Do
            bytes.Write(Take(chunk), 0, chunk)
        Loop
        Return bytes.ToArray()
    End Function
End Class
