' SQL Server stand-in: writes the TDS response tokens (COLMETADATA, ROW, DONE*, RETURNSTATUS,
' RETURNVALUE, ERROR, ENVCHANGE, LOGINACK).
Imports System.Globalization

Public Class TokenWriter
    Private ReadOnly data As New MemoryStream

    Public Function ToArray() As Byte()
        Return data.ToArray()
    End Function

    Public Sub Byte1(ByVal value As Integer)
        data.WriteByte(CByte(value And &HFF))
    End Sub

    Public Sub Bytes(ByVal value As Byte())
        data.Write(value, 0, value.Length)
    End Sub

    Public Sub WordBE(ByVal value As Integer)
        Byte1(value >> 8) : Byte1(value)
    End Sub

    Public Sub Word(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(CUShort(value And &HFFFF)))
    End Sub

    Public Sub Int4(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(value))
    End Sub

    Private Sub BVarchar(ByVal text As String)
        Byte1(text.Length) : Bytes(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>A token with a USHORT length: the body is written first, then framed.</summary>
    Private Sub Framed(ByVal token As Integer, ByVal body As TokenWriter)
        Byte1(token) : Word(body.data.Length) : Bytes(body.ToArray())
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal count As Long)
        Byte1(token) : Word(status) : Word(0) : Bytes(BitConverter.GetBytes(count))
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        Dim body As New TokenWriter
        body.Int4(number) : body.Byte1(1) : body.Byte1(severity)
        body.Word(message.Length) : body.Bytes(Encoding.Unicode.GetBytes(message))
        ' The server name is fixed as localhost, the procedure name is empty and the line number
        ' is 1, where SQL Server reports its own name and the failing procedure and line.
        body.BVarchar("localhost") : body.BVarchar("") : body.Int4(1)
        Framed(&HAA, body)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        Dim body As New TokenWriter
        body.Byte1(type) : body.BVarchar(newValue) : body.BVarchar(oldValue)
        Framed(&HE3, body)
    End Sub

    Public Sub EnvChangeBytes(ByVal type As Integer, ByVal newValue As Byte())
        Dim body As New TokenWriter
        body.Byte1(type) : body.Byte1(newValue.Length) : body.Bytes(newValue) : body.Byte1(0)
        Framed(&HE3, body)
    End Sub

    Public Sub LoginAck(ByVal tdsVersion As Byte())
        Dim body As New TokenWriter
        body.Byte1(1) : body.Bytes(tdsVersion) : body.BVarchar("Microsoft SQL Server") : body.Bytes(New Byte() {15, 0, 7, &HD0})
        Framed(&HAD, body)
    End Sub

    Public Sub ReturnStatus(ByVal value As Integer)
        Byte1(&H79) : Int4(value)
    End Sub

    Public Sub ReturnValue(ByVal ordinal As Integer, ByVal parameter As RpcParameter)
        Byte1(&HAC) : Word(ordinal) : BVarchar(parameter.Name) : Byte1(1) : Int4(0) : Word(1)
        Dim kind As String = KindOfTypeInfo(parameter.TypeInfo)
        ' Only parameters sent as nullable integer, bit, float or datetime keep their type; every
        ' other one comes back as nvarchar(max) text, binary and varchar ones included, where SQL
        ' Server returns the type each was sent with.
        If kind = "NVARCHAR" Then
            Bytes(TypeInfoOf(kind))
        Else
            Bytes(parameter.TypeInfo)
        End If
        Value(kind, parameter.Value, parameter.TypeInfo)
    End Sub

    Private Shared Function KindOfTypeInfo(ByVal typeInfo As Byte()) As String
        Select Case typeInfo(0)
            Case &H26 : Return If(typeInfo(1) = 8, "I8", If(typeInfo(1) = 4, "I4", If(typeInfo(1) = 2, "I2", "I1")))
            Case &H68 : Return "BIT"
            Case &H6D : Return If(typeInfo(1) = 8, "FLT", "FLT4")
            Case &H6F : Return If(typeInfo(1) = 8, "DATE", "DATE4")
            Case Else : Return "NVARCHAR"
        End Select
    End Function

    Private Shared Function TypeInfoOf(ByVal kind As String) As Byte()
        Select Case kind
            Case "I4" : Return New Byte() {&H26, 4}
            Case "I8" : Return New Byte() {&H26, 8}
            Case "BIT" : Return New Byte() {&H68, 1}
            Case "FLT" : Return New Byte() {&H6D, 8}
            Case "DATE" : Return New Byte() {&H6F, 8}
            Case Else : Return New Byte() {&HE7, &HFF, &HFF, 9, 4, &HD0, 0, &H34}
        End Select
    End Function

    ''' <summary>The TDS type of a result column, from its declared type or else its values.</summary>
    Private Shared Function KindOfColumn(ByVal declared As String, ByVal values As IEnumerable(Of Object)) As String
        ' Result columns are only ever int, bigint, bit, float, datetime or nvarchar(max), chosen
        ' from the declared SQLite type or else the values, where SQL Server describes each column
        ' with its own type, such as decimal or varbinary.
        declared = If(declared, "").ToLowerInvariant()
        If declared.Contains("date") OrElse declared.Contains("time") Then Return "DATE"
        If declared = "bit" Then Return "BIT"
        If declared.Contains("float") OrElse declared.Contains("real") OrElse declared.Contains("double") Then Return "FLT"
        If declared.Contains("char") OrElse declared.Contains("text") Then Return "NVARCHAR"
        Dim sample As Object = values.FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull)
        If declared.Contains("int") OrElse TypeOf sample Is Long Then
            If values.All(Function(v) Not TypeOf v Is Long OrElse (CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue)) Then Return "I4"
            Return "I8"
        End If
        If TypeOf sample Is Double Then Return "FLT"
        Return "NVARCHAR"
    End Function

    Private Sub Value(ByVal kind As String, ByVal value As Object, Optional ByVal typeInfo As Byte() = Nothing)
        Dim isNull As Boolean = value Is Nothing OrElse TypeOf value Is DBNull
        Select Case kind
            Case "I1", "I2", "I4", "I8"
                Dim size As Integer = If(kind = "I8", 8, If(kind = "I4", 4, If(kind = "I2", 2, 1)))
                If isNull Then Byte1(0) : Return
                Byte1(size)
                data.Write(BitConverter.GetBytes(Convert.ToInt64(value, CultureInfo.InvariantCulture)), 0, size)
            Case "BIT"
                If isNull Then Byte1(0) : Return
                Byte1(1) : Byte1(If(TypeOf value Is String, CBool(value), Convert.ToInt64(value) <> 0))
            Case "FLT", "FLT4"
                If isNull Then Byte1(0) : Return
                If kind = "FLT" Then Byte1(8) : Bytes(BitConverter.GetBytes(Convert.ToDouble(value, CultureInfo.InvariantCulture))) Else Byte1(4) : Bytes(BitConverter.GetBytes(Convert.ToSingle(value, CultureInfo.InvariantCulture)))
            Case "DATE", "DATE4"
                If isNull Then Byte1(0) : Return
                Dim moment As DateTime = If(TypeOf value Is DateTime, CDate(value), DateTime.Parse(CStr(value), CultureInfo.InvariantCulture))
                Dim days As Integer = CInt(Math.Floor((moment.Date - New DateTime(1900, 1, 1)).TotalDays))
                If kind = "DATE4" Then
                    Byte1(4) : Word(days) : Word(CInt(moment.TimeOfDay.TotalMinutes))
                Else
                    Byte1(8) : Int4(days) : Int4(CInt(Math.Round(moment.TimeOfDay.TotalMilliseconds * 0.3)))
                End If
            Case Else
                If isNull Then Bytes(BitConverter.GetBytes(ULong.MaxValue)) : Return
                Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                Bytes(BitConverter.GetBytes(CULng(text.Length)))
                If text.Length > 0 Then Int4(text.Length) : Bytes(text)
                Int4(0)
        End Select
    End Sub

    ''' <summary>A statement's result set (COLMETADATA and ROWs) or count, closed by a DONE token.</summary>
    Public Sub Result(ByVal result As StatementResult, ByVal doneToken As Integer, ByVal more As Boolean)
        Dim status As Integer = &H10 Or If(more, 1, 0)
        If result.Columns IsNot Nothing Then
            Dim kinds As New List(Of String)
            Byte1(&H81) : Word(result.Columns.Count)
            For i As Integer = 0 To result.Columns.Count - 1
                Dim column As Integer = i
                kinds.Add(KindOfColumn(result.DeclaredTypes(i), result.Rows.Select(Function(r) r(column))))
                Int4(0) : Word(1) : Bytes(TypeInfoOf(kinds(i))) : BVarchar(result.Columns(i))
            Next
            For Each row As Object() In result.Rows
                Byte1(&HD1)
                For i As Integer = 0 To row.Length - 1
                    Value(kinds(i), row(i))
                Next
            Next
        End If
        Done(doneToken, status, result.RowsAffected)
    End Sub
End Class
