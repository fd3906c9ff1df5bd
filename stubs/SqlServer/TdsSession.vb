' Stand-in for one SQL Server session: the TDS 7.4 conversation with one SqlClient connection,
' its statements run on that catalog's SQLite file.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' One client connection: reads TDS messages and answers each one until the client goes away.
''' </summary>
Public Class TdsSession

    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly maCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly mDateBase As New DateTime(1900, 1, 1)

    Private ReadOnly mClient As TcpClient
    Private ReadOnly mStream As NetworkStream
    Private ReadOnly miSpid As Integer
    Private ReadOnly mReply As New MemoryStream
    Private ReadOnly mWriter As New BinaryWriter(mReply)
    Private miPacketSize As Integer = 4096
    Private miPacketId As Integer
    Private mCatalog As SqliteConnection

    Public Sub New(client As TcpClient, iSpid As Integer)
        mClient = client
        mStream = client.GetStream()
        miSpid = iSpid
    End Sub

    Public Sub Run()
        Try
            Dim iType As Integer
            Dim aMessage As Byte() = ReadMessage(iType)
            While aMessage IsNot Nothing
                Try
                    Select Case iType
                        Case &H12 : PreLogin()
                        Case &H10 : Login(aMessage)
                        Case &H1
                            Dim iHeaders As Integer = BitConverter.ToInt32(aMessage, 0)
                            RunBatch(Encoding.Unicode.GetString(aMessage, iHeaders, aMessage.Length - iHeaders), New Dictionary(Of String, Object), False)
                        Case &H3 : RunProcedure(aMessage)
                        Case &H6 : WriteDone(&HFD, &H20, 0, 0)
                        Case Else : Throw New NotSupportedException("TDS request type " & iType & " is not supported.")
                    End Select
                Catch ex As Exception
                    mReply.SetLength(0)
                    WriteError(50000, ex.Message)
                    WriteDone(&HFD, 2, 0, 0)
                End Try
                Send()
                aMessage = ReadMessage(iType)
            End While
        Catch ex As IOException
        Finally
            If mCatalog IsNot Nothing Then mCatalog.Dispose()
            mClient.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the packets of one message up to the one marked end of message; Nothing once the client has gone.
    ''' </summary>
    Private Function ReadMessage(ByRef iType As Integer) As Byte()
        Dim message As New MemoryStream
        Dim aHeader(7) As Byte
        Do
            If Not ReadFull(aHeader) Then Return Nothing
            iType = aHeader(0)
            Dim aBody(aHeader(2) * 256 + aHeader(3) - 9) As Byte
            If Not ReadFull(aBody) Then Return Nothing
            message.Write(aBody, 0, aBody.Length)
        Loop Until (aHeader(1) And 1) <> 0
        Return message.ToArray()
    End Function

    Private Function ReadFull(aBuffer As Byte()) As Boolean
        Dim iDone As Integer = 0
        While iDone < aBuffer.Length
            Dim iRead As Integer = mStream.Read(aBuffer, iDone, aBuffer.Length - iDone)
            If iRead <= 0 Then Return False
            iDone += iRead
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends the tokens written so far as one tabular-result message, in packets of the negotiated size.
    ''' </summary>
    Private Sub Send()
        If mReply.Length = 0 Then Return
        Dim aMessage As Byte() = mReply.ToArray()
        Dim packets As New MemoryStream
        Dim iOffset As Integer = 0
        mReply.SetLength(0)
        Do
            Dim iLength As Integer = Math.Min(miPacketSize - 8, aMessage.Length - iOffset)
            Dim bLast As Boolean = iOffset + iLength >= aMessage.Length
            miPacketId = (miPacketId + 1) Mod 256
            packets.Write({4, CByte(If(bLast, 1, 0)), CByte((iLength + 8) \ 256), CByte((iLength + 8) Mod 256),
                           CByte(miSpid \ 256), CByte(miSpid Mod 256), CByte(miPacketId), 0}, 0, 8)
            packets.Write(aMessage, iOffset, iLength)
            iOffset += iLength
        Loop Until iOffset >= aMessage.Length
        packets.WriteTo(mStream)
    End Sub

    ''' <summary>
    ''' Answers pre-login with version 15.0, encryption not supported, no instance, no MARS.
    ''' </summary>
    Private Sub PreLogin()
        mWriter.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                  15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    ''' <summary>
    ''' Signs in any SQL or integrated login (an SSPI token is not checked) to the catalog it names,
    ''' or refuses with error 4060 when no such catalog file exists.
    ''' </summary>
    Private Sub Login(aLogin As Byte())
        Dim sDatabase As String = Encoding.Unicode.GetString(aLogin, BitConverter.ToUInt16(aLogin, 68), BitConverter.ToUInt16(aLogin, 70) * 2)
        ' On SQL Server an empty database name means the login's default database; here it always
        ' means master, so the login fails with 4060 unless a master catalog file exists.
        If sDatabase = "" Then sDatabase = "master"
        Dim sPath As String = SqlServer.CatalogPath(sDatabase)
        If sPath Is Nothing Then
            WriteError(4060, "Cannot open database """ & sDatabase & """ requested by the login. The login failed.", 11)
            WriteDone(&HFD, 2, 0, 0)
            Return
        End If
        mCatalog = SqlServer.OpenCatalog(sPath)
        Dim iPacketSize As Integer = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(aLogin, 8)))
        WriteToken(&HE3, {1}, TextBytes(sDatabase), TextBytes("master"))
        WriteToken(&HE3, {7, 5}, maCollation, {0})
        WriteToken(&HE3, {2}, TextBytes("us_english"), TextBytes(""))
        WriteToken(&HE3, {4}, TextBytes(CStr(iPacketSize)), TextBytes("4096"))
        WriteToken(&HAD, {1, &H74, 0, 0, 4}, TextBytes("SQL Server stand-in"), {15, 0, 7, &HD0})
        WriteDone(&HFD, 0, 0, 0)
        Send()
        miPacketSize = iPacketSize
    End Sub

    ''' <summary>
    ''' Runs an RPC request for sp_executesql: its statement with the named parameters after the declarations.
    ''' </summary>
    Private Sub RunProcedure(aRequest As Byte())
        Dim p As Integer = BitConverter.ToInt32(aRequest, 0)
        Dim iNameLength As Integer = BitConverter.ToUInt16(aRequest, p)
        Dim sProcedure As String = If(iNameLength = &HFFFF, CStr(BitConverter.ToUInt16(aRequest, p + 2)), Encoding.Unicode.GetString(aRequest, p + 2, iNameLength * 2))
        p += If(iNameLength = &HFFFF, 6, 4 + iNameLength * 2)
        Dim names As New List(Of String), values As New List(Of Object)
        While p < aRequest.Length AndAlso aRequest(p) < &H80
            names.Add(Encoding.Unicode.GetString(aRequest, p + 1, aRequest(p) * 2))
            p += aRequest(p) * 2 + 2
            values.Add(ReadValue(aRequest, p))
        End While
        ' SQL Server runs any stored procedure that exists; here every procedure other than
        ' sp_executesql is refused with error 2812.
        If sProcedure <> "10" AndAlso Not sProcedure.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            WriteError(2812, "Could not find stored procedure '" & sProcedure & "'.")
            WriteDone(&HFE, 2, 0, 0)
            Return
        End If
        Dim parameters As New Dictionary(Of String, Object)
        ' Values 0 and 1 are the statement and its declaration list; the declared types are not
        ' used, and each value is bound by the name it was read with. Unlike SQL Server, OUTPUT
        ' parameters get no value back.
        For i As Integer = 2 To names.Count - 1
            parameters(names(i)) = values(i)
        Next
        RunBatch(CStr(values(0)), parameters, True)
    End Sub

    ''' <summary>
    ''' Reads one RPC parameter value as SQLite stores it: dates as 'yyyy-MM-dd HH:mm:ss.fff' text,
    ''' bits as 0 or 1, decimals as doubles.
    ''' </summary>
    Private Function ReadValue(d As Byte(), ByRef p As Integer) As Object
        Dim iType As Integer = d(p)
        Dim aValue As Byte()
        Dim iScale As Integer = 0
        p += 1
        Select Case iType
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' nvarchar, nchar, varchar, char, varbinary, binary
                Dim bPlp As Boolean = BitConverter.ToUInt16(d, p) = &HFFFF
                p += If(iType = &HA5 OrElse iType = &HAD, 2, 7)
                If bPlp Then
                    aValue = ReadPlp(d, p)
                Else
                    Dim iLength As Integer = BitConverter.ToUInt16(d, p)
                    aValue = If(iLength = &HFFFF, Nothing, d.Skip(p + 2).Take(iLength).ToArray())
                    p += 2 + If(aValue Is Nothing, 0, iLength)
                End If
            Case &H63, &H23, &H22 ' ntext, text, image
                p += If(iType = &H22, 4, 9)
                Dim iLength As Integer = BitConverter.ToInt32(d, p)
                aValue = If(iLength = -1, Nothing, d.Skip(p + 4).Take(iLength).ToArray())
                p += 4 + Math.Max(iLength, 0)
            Case &H2A, &H28 ' datetime2, date
                If iType = &H2A Then iScale = d(p) : p += 1
                aValue = d.Skip(p + 1).Take(d(p)).ToArray()
                p += 1 + aValue.Length
                If aValue.Length = 0 Then Return DBNull.Value
                Dim lTime As Long = 0
                For i As Integer = aValue.Length - 4 To 0 Step -1
                    lTime = lTime * 256 + aValue(i)
                Next
                Dim iDays As Integer = aValue(aValue.Length - 3) + aValue(aValue.Length - 2) * 256 + aValue(aValue.Length - 1) * 65536
                Return New DateTime(1, 1, 1).AddDays(iDays).AddTicks(lTime * CLng(10 ^ (7 - iScale))).ToString("yyyy-MM-dd HH:mm:ss.fff")
            Case Else ' intn, bitn, fltn, datetimn, decimaln, numericn
                If iType = &H6A OrElse iType = &H6C Then iScale = d(p + 2) : p += 2
                aValue = d.Skip(p + 2).Take(d(p + 1)).ToArray()
                p += 2 + aValue.Length
                If aValue.Length = 0 Then Return DBNull.Value
                Select Case iType
                    Case &H26 : Return If(aValue.Length = 8, BitConverter.ToInt64(aValue, 0), If(aValue.Length = 4, BitConverter.ToInt32(aValue, 0), If(aValue.Length = 2, BitConverter.ToInt16(aValue, 0), aValue(0))))
                    Case &H68 : Return If(aValue(0) = 0, 0, 1)
                    Case &H6D : Return If(aValue.Length = 8, BitConverter.ToDouble(aValue, 0), BitConverter.ToSingle(aValue, 0))
                    Case &H6F
                        Return mDateBase.AddDays(BitConverter.ToInt32(aValue, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(aValue, 4) / 0.3)).ToString("yyyy-MM-dd HH:mm:ss.fff")
                    Case &H6A, &H6C
                        Dim aMagnitude(15) As Byte
                        Array.Copy(aValue, 1, aMagnitude, 0, aValue.Length - 1)
                        Return CDbl(New Decimal(BitConverter.ToInt32(aMagnitude, 0), BitConverter.ToInt32(aMagnitude, 4), BitConverter.ToInt32(aMagnitude, 8), aValue(0) = 0, CByte(iScale)))
                End Select
                Throw New NotSupportedException("Parameter type " & iType & " is not supported.")
        End Select
        If aValue Is Nothing Then Return DBNull.Value
        If iType = &HA5 OrElse iType = &HAD OrElse iType = &H22 Then Return aValue
        ' varchar, char and text parameters are decoded as code page 1252 whatever collation the
        ' client sent with them, where SQL Server follows the collation's code page.
        If iType = &HA7 OrElse iType = &HAF OrElse iType = &H23 Then Return Encoding.GetEncoding(1252).GetString(aValue)
        Return Encoding.Unicode.GetString(aValue)
    End Function

    ''' <summary>
    ''' Reads a partially length-prefixed value: total length, then chunks up to an empty one.
    ''' </summary>
    Private Function ReadPlp(d As Byte(), ByRef p As Integer) As Byte()
        Dim bNull As Boolean = BitConverter.ToUInt64(d, p) = ULong.MaxValue
        Dim value As New MemoryStream
        p += 8
        If bNull Then Return Nothing
        Dim iChunk As Integer = BitConverter.ToInt32(d, p)
        While iChunk > 0
            value.Write(d, p + 4, iChunk)
            p += 4 + iChunk
            iChunk = BitConverter.ToInt32(d, p)
        End While
        p += 4
        Return value.ToArray()
    End Function

    ''' <summary>
    ''' Runs each statement of a batch in turn, answering rows and row counts, and stops at the first
    ''' error with an ERROR token. An RPC answers with DONEINPROC per statement and a closing DONEPROC.
    ''' </summary>
    Private Sub RunBatch(sBatch As String, parameters As Dictionary(Of String, Object), bRpc As Boolean)
        Dim iStatus As Integer = 0
        Dim lStart As Long = mReply.Length
        Try
            For Each sStatement In TSql.Statements(sBatch)
                Using command As New SqliteCommand(sStatement, mCatalog)
                    For Each parameter In parameters
                        command.Parameters.AddWithValue(parameter.Key, parameter.Value)
                    Next
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        Dim iCommand As Integer = Array.IndexOf({"SELECT", "", "INSERT", "DELETE", "UPDATE"}, Regex.Match(sStatement, "^\w*").Value.ToUpperInvariant())
                        If reader.FieldCount > 0 Then
                            WriteDone(If(bRpc, &HFF, &HFD), &H11, &HC1, WriteRows(reader))
                        ElseIf iCommand > 1 Then
                            WriteDone(If(bRpc, &HFF, &HFD), &H11, &HC1 + iCommand, reader.RecordsAffected)
                        Else
                            WriteDone(If(bRpc, &HFF, &HFD), 1, 0, 0)
                        End If
                    End Using
                End Using
                lStart = mReply.Length
            Next
        Catch ex As Exception
            Dim sMessage As String = Regex.Replace(ex.Message, "^SQLite error\s+|\s*\n\s*", " ").Trim()
            ' Unlike SQL Server, where many statement errors, such as a key violation, end only
            ' that statement, here any error ends the batch; earlier statements' answers stay in
            ' the reply and their changes stay made.
            mReply.SetLength(lStart)
            ' Only syntax, missing-table and missing-column errors get SQL Server's numbers; every
            ' other SQLite error, a constraint failure included, is reported as 50000.
            WriteError(If(sMessage.Contains("syntax error"), 102, If(sMessage.Contains("no such table"), 208, If(sMessage.Contains("no such column"), 207, 50000))), sMessage)
            iStatus = 2
        End Try
        If bRpc AndAlso iStatus = 0 Then mWriter.Write(CByte(&H79)) : mWriter.Write(0)
        WriteDone(If(bRpc, &HFE, &HFD), iStatus, 0, 0)
    End Sub

    ''' <summary>
    ''' Writes COLMETADATA and one ROW per result row; returns the row count. A column's type comes from
    ''' its values (whole numbers int, or bigint past int's range; an expression's text in the stored
    ''' date format datetime), else from its declared type.
    ''' </summary>
    Private Function WriteRows(reader As SqliteDataReader) As Long
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim aRow(reader.FieldCount - 1) As Object
            reader.GetValues(aRow)
            rows.Add(aRow)
        End While
        Dim aKinds(reader.FieldCount - 1) As Char
        Dim aScales(reader.FieldCount - 1) As Integer
        mWriter.Write(CByte(&H81))
        mWriter.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            Dim sDeclared As String = reader.GetDataTypeName(i).ToLowerInvariant()
            For Each aRow In rows
                Dim cKind As Char = KindOf(sDeclared, aRow(i))
                ' Unlike SQL Server, where the declared type fixes a column's type, the type here
                ' follows the rows: int widens to bigint or float, bigint to float, and date-like
                ' text falls back to text once any row is plain text. A column holding 5 and
                ' 3000000000 is sent as bigint; holding only 5, as int.
                If aKinds(i) = Nothing OrElse aKinds(i) = "n"c OrElse {"il", "if", "lf", "ts"}.Contains(aKinds(i) & cKind) Then aKinds(i) = cKind
            Next
            If aKinds(i) = Nothing OrElse aKinds(i) = "n"c Then aKinds(i) = KindOf(sDeclared, Nothing)
            Dim scale As Match = Regex.Match(sDeclared, ",\s*(\d+)")
            aScales(i) = If(scale.Success, CInt(scale.Groups(1).Value), If(sDeclared.Contains("money"), 4, 0))
            mWriter.Write(0)
            mWriter.Write(CUShort(1))
            Select Case aKinds(i)
                Case "i"c : mWriter.Write(New Byte() {&H26, 4})
                Case "l"c : mWriter.Write(New Byte() {&H26, 8})
                Case "f"c : mWriter.Write(New Byte() {&H6D, 8})
                Case "t"c : mWriter.Write(New Byte() {&H6F, 8})
                Case "b"c : mWriter.Write(New Byte() {&H68, 1})
                Case "m"c : mWriter.Write(New Byte() {&H6A, 17, 38, CByte(aScales(i))})
                ' Every text column is described as nvarchar(max) whatever its declared length,
                ' and every decimal as precision 38, so a client reading the schema sees other
                ' sizes than SQL Server would report.
                Case Else : mWriter.Write(New Byte() {&HE7, &HFF, &HFF}) : mWriter.Write(maCollation)
            End Select
            mWriter.Write(TextBytes(Left(reader.GetName(i), 128)))
        Next
        For Each aRow In rows
            mWriter.Write(CByte(&HD1))
            For i As Integer = 0 To aRow.Length - 1
                WriteValue(aKinds(i), aScales(i), aRow(i))
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>
    ''' The TDS type for a value (n when null) or, for Nothing, for the declared column type:
    ''' i int, l bigint, f float, m decimal, b bit, t datetime, s nvarchar(max).
    ''' </summary>
    Private Function KindOf(sDeclared As String, oValue As Object) As Char
        If oValue Is Nothing Then
            If sDeclared.Contains("bigint") Then Return "l"c
            If sDeclared.Contains("int") Then Return "i"c
            If sDeclared = "bit" Then Return "b"c
            If sDeclared.Contains("date") OrElse sDeclared.Contains("time") Then Return "t"c
            If sDeclared.Contains("dec") OrElse sDeclared.Contains("num") OrElse sDeclared.Contains("money") Then Return "m"c
            If sDeclared.Contains("float") OrElse sDeclared.Contains("real") OrElse sDeclared.Contains("double") Then Return "f"c
            Return "s"c
        End If
        Select Case Type.GetTypeCode(oValue.GetType())
            Case TypeCode.DBNull : Return "n"c
            Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32 : Return "i"c
            Case TypeCode.Int64 : Return If(sDeclared.Contains("bigint") OrElse oValue > Integer.MaxValue OrElse oValue < Integer.MinValue, "l"c, "i"c)
            Case TypeCode.Single, TypeCode.Double : Return "f"c
            Case TypeCode.Decimal : Return "m"c
            Case TypeCode.Boolean : Return "b"c
            Case TypeCode.DateTime : Return "t"c
            Case TypeCode.String : If sDeclared = "" AndAlso Regex.IsMatch(oValue, "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$") Then Return "t"c
        End Select
        Return "s"c
    End Function

    Private Sub WriteValue(cKind As Char, iScale As Integer, oValue As Object)
        If cKind = "s"c Then
            If IsDBNull(oValue) Then mWriter.Write(ULong.MaxValue) : Return
            Dim aText As Byte() = Encoding.Unicode.GetBytes(CStr(oValue))
            mWriter.Write(CULng(aText.Length))
            If aText.Length > 0 Then mWriter.Write(aText.Length) : mWriter.Write(aText)
            mWriter.Write(0)
            Return
        End If
        If IsDBNull(oValue) Then mWriter.Write(CByte(0)) : Return
        Select Case cKind
            Case "i"c : mWriter.Write(CByte(4)) : mWriter.Write(CInt(oValue))
            Case "l"c : mWriter.Write(CByte(8)) : mWriter.Write(CLng(oValue))
            Case "f"c : mWriter.Write(CByte(8)) : mWriter.Write(CDbl(oValue))
            Case "b"c : mWriter.Write(CByte(1)) : mWriter.Write(CByte(If(CBool(oValue), 1, 0)))
            Case "t"c
                Dim dValue As DateTime = CDate(oValue)
                mWriter.Write(CByte(8))
                mWriter.Write(CInt((dValue.Date - mDateBase).TotalDays))
                ' A day holds 86400 × 300 = 25920000 ticks of 1/300 second, so 25919999 is the
                ' last. SQL Server rounds 23:59:59.999 up to midnight of the next day; here it
                ' stays on the same day at the last tick.
                mWriter.Write(CInt(Math.Min(Math.Round(dValue.TimeOfDay.TotalMilliseconds * 0.3), 25919999)))
            Case "m"c
                Dim dValue As Decimal = Decimal.Round(CDec(oValue), iScale)
                Dim aBits As Integer() = Decimal.GetBits(Decimal.Truncate(Math.Abs(dValue) * CDec(10 ^ iScale)))
                mWriter.Write(New Byte() {17, CByte(If(dValue < 0, 0, 1))})
                mWriter.Write(aBits(0)) : mWriter.Write(aBits(1)) : mWriter.Write(aBits(2)) : mWriter.Write(0)
        End Select
    End Sub

    ''' <summary>
    ''' Writes a token: its type, two-byte length and body.
    ''' </summary>
    Private Sub WriteToken(iToken As Byte, ParamArray aParts As Byte()())
        mWriter.Write(iToken)
        mWriter.Write(CUShort(aParts.Sum(Function(aPart) aPart.Length)))
        For Each aPart In aParts
            mWriter.Write(aPart)
        Next
    End Sub

    ''' <summary>
    ''' Text with a one-byte length in characters.
    ''' </summary>
    Private Shared Function TextBytes(sText As String) As Byte()
        Return New Byte() {CByte(sText.Length)}.Concat(Encoding.Unicode.GetBytes(sText)).ToArray()
    End Function

    Private Sub WriteDone(iToken As Byte, iStatus As Integer, iCommand As Integer, lCount As Long)
        mWriter.Write(iToken)
        mWriter.Write(CUShort(iStatus))
        mWriter.Write(CUShort(iCommand))
        mWriter.Write(lCount)
    End Sub

    Private Sub WriteError(iNumber As Integer, sMessage As String, Optional iClass As Byte = 16)
        WriteToken(&HAA, BitConverter.GetBytes(iNumber), {1, iClass}, BitConverter.GetBytes(CUShort(sMessage.Length)),
                   Encoding.Unicode.GetBytes(sMessage), TextBytes(Environment.MachineName), TextBytes(""), BitConverter.GetBytes(1))
    End Sub
End Class
