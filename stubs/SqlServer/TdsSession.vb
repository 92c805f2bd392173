' Stand-in for SQL Server (not the real product): one client connection speaking TDS 7.4 as
' System.Data.SqlClient does (PRELOGIN without encryption, LOGIN7, SQL batches, RPC sp_executesql,
' attention, connection reset). The statements go to clsEngine.

Public Class clsTdsSession
    Private Const PKT_BATCH As Byte = &H1, PKT_RPC As Byte = &H3, PKT_REPLY As Byte = &H4, PKT_ATTENTION As Byte = &H6
    Private Const PKT_LOGIN As Byte = &H10, PKT_PRELOGIN As Byte = &H12
    Private Const TOK_DONE As Integer = &HFD, TOK_DONEPROC As Integer = &HFE, TOK_DONEINPROC As Integer = &HFF
    Private Const DONE_MORE As Integer = &H1, DONE_ERROR As Integer = &H2, DONE_COUNT As Integer = &H10, DONE_ATTN As Integer = &H20
    Private Const ENV_DATABASE As Integer = 1, ENV_PACKETSIZE As Integer = 4, ENV_COLLATION As Integer = 7, ENV_RESETACK As Integer = 18
    ' Japanese_CI_AS: LCID 0x411, ignore case, kana and width.
    Private Shared ReadOnly COLLATION As Byte() = {&H11, &H4, &HD0, &H0, &H0}
    Private Shared ReadOnly BASE_DATE As New Date(1900, 1, 1)
    Private ReadOnly mobjClient As TcpClient
    Private ReadOnly mobjStream As NetworkStream
    Private ReadOnly mobjEngine As clsEngine
    Private ReadOnly mintSpid As Integer
    Private mintPacketSize As Integer = 4096
    Private mstrDatabase As String = "master"
    Private mstrLoginDatabase As String = "master"

    Public Sub New(ByVal objClient As TcpClient, ByVal objEngine As clsEngine, ByVal intSpid As Integer)
        mobjClient = objClient
        mobjStream = objClient.GetStream
        mobjEngine = objEngine
        mintSpid = intSpid
    End Sub

    ''' <summary>Answers one request after another until the client closes.</summary>
    Public Sub Run()
        Try
            Do
                Dim bytType As Byte, blnReset As Boolean
                Dim bytMessage As Byte() = ReadMessage(bytType, blnReset)
                If bytMessage Is Nothing Then Exit Do
                Dim objOut As New clsWriter
                ' Only the current database goes back to the login database here. SQL Server's
                ' connection reset also drops temporary tables, closes cursors and restores SET
                ' options.
                If blnReset Then
                    ' Connection reset (pooling): back to the login database.
                    WriteEnvChange(objOut, ENV_RESETACK, Nothing, Nothing)
                    If mstrDatabase <> mstrLoginDatabase Then WriteEnvChange(objOut, ENV_DATABASE, mstrLoginDatabase, mstrDatabase)
                    mstrDatabase = mstrLoginDatabase
                End If
                Try
                    Select Case bytType
                        Case PKT_PRELOGIN
                            WritePrelogin(objOut)
                        Case PKT_LOGIN
                            Login(bytMessage, objOut)
                        Case PKT_BATCH
                            ' ALL_HEADERS first, then the UTF-16 text.
                            Dim intHeaders As Integer = BitConverter.ToInt32(bytMessage, 0)
                            RunBatch(Encoding.Unicode.GetString(bytMessage, intHeaders, bytMessage.Length - intHeaders), Nothing, False, objOut)
                        Case PKT_RPC
                            RunRpc(bytMessage, objOut)
                        Case PKT_ATTENTION
                            WriteDone(objOut, TOK_DONE, DONE_ATTN, 0, 0)
                        Case Else
                            ' Transaction manager requests (type 0x0E), which SqlClient sends for
                            ' BeginTransaction, end here with error 50000. SQL Server carries them
                            ' out.
                            Throw New clsSqlError(50000, "The SQL Server stand-in does not take TDS messages of type " & bytType & ".")
                    End Select
                Catch ex As clsSqlError
                    WriteError(objOut, ex.intNumber, ex.Message)
                    WriteDone(objOut, If(bytType = PKT_RPC, TOK_DONEPROC, TOK_DONE), DONE_ERROR, 0, 0)
                End Try
                SendMessage(objOut.ToArray)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            ' The client went away.
        Catch ex As Exception
            Console.Error.WriteLine("connection " & mintSpid & ": " & ex.ToString)
        Finally
            mobjClient.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>Joins the packets of one message; a message the client marked "ignore" is dropped.</summary>
    Private Function ReadMessage(ByRef bytType As Byte, ByRef blnReset As Boolean) As Byte()
        Dim objBody As New MemoryStream
        Dim bytHeader(7) As Byte
        Dim blnFirst As Boolean = True
        Do
            If Not ReadFull(bytHeader) Then Return Nothing
            Dim bytData(bytHeader(2) * 256 + bytHeader(3) - 9) As Byte
            If Not ReadFull(bytData) Then Return Nothing
            If blnFirst Then
                bytType = bytHeader(0)
                blnReset = (bytHeader(1) And &H18) <> 0
                blnFirst = False
            End If
            objBody.Write(bytData, 0, bytData.Length)
            If (bytHeader(1) And 1) <> 0 Then
                If (bytHeader(1) And 2) = 0 Then Return objBody.ToArray
                objBody.SetLength(0)
                blnFirst = True
            End If
        Loop
    End Function

    Private Function ReadFull(ByVal bytBuffer As Byte()) As Boolean
        Dim intRead As Integer = 0
        While intRead < bytBuffer.Length
            Dim intCount As Integer = mobjStream.Read(bytBuffer, intRead, bytBuffer.Length - intRead)
            If intCount = 0 Then Return False
            intRead += intCount
        End While
        Return True
    End Function

    Private Sub SendMessage(ByVal bytBody As Byte())
        Dim intPos As Integer = 0
        Dim intPacketId As Integer = 1
        Do
            Dim intLength As Integer = Math.Min(mintPacketSize - 8, bytBody.Length - intPos)
            Dim blnLast As Boolean = intPos + intLength >= bytBody.Length
            Dim bytPacket(intLength + 7) As Byte
            bytPacket(0) = PKT_REPLY
            bytPacket(1) = If(blnLast, CByte(1), CByte(0))
            bytPacket(2) = CByte((intLength + 8) >> 8)
            bytPacket(3) = CByte((intLength + 8) And &HFF)
            bytPacket(4) = CByte((mintSpid >> 8) And &HFF)
            bytPacket(5) = CByte(mintSpid And &HFF)
            bytPacket(6) = CByte(intPacketId And &HFF)
            Buffer.BlockCopy(bytBody, intPos, bytPacket, 8, intLength)
            mobjStream.Write(bytPacket, 0, bytPacket.Length)
            intPos += intLength
            intPacketId += 1
            If blnLast Then Exit Do
        Loop
    End Sub

#End Region

#Region "Requests"

    Private Sub WritePrelogin(ByVal objOut As clsWriter)
        ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS (off); offsets and sizes big-endian.
        Dim bytOptions As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        ' The client's own PRELOGIN options are never read, and encryption is always refused. SQL
        ' Server reads the client's options and can negotiate TLS.
        Dim intTokens As Integer() = {0, 1, 2, 4}
        Dim intOffset As Integer = intTokens.Length * 5 + 1
        For intIndex As Integer = 0 To intTokens.Length - 1
            objOut.U8(intTokens(intIndex))
            objOut.U8(intOffset >> 8) : objOut.U8(intOffset)
            objOut.U8(0) : objOut.U8(bytOptions(intIndex).Length)
            intOffset += bytOptions(intIndex).Length
        Next
        objOut.U8(&HFF)
        For Each bytOption As Byte() In bytOptions
            objOut.Bytes(bytOption)
        Next
    End Sub

    Private Sub Login(ByVal bytMessage As Byte(), ByVal objOut As clsWriter)
        ' Fixed part: packet size at 8; offset/length pairs of the variable part, Database at 68.
        Dim intPacketSize As Integer = BitConverter.ToInt32(bytMessage, 8)
        Dim intOffset As Integer = BitConverter.ToUInt16(bytMessage, 68)
        Dim strDatabase As String = Encoding.Unicode.GetString(bytMessage, intOffset, BitConverter.ToUInt16(bytMessage, 70) * 2)
        If strDatabase = "" Then strDatabase = "master"
        If Not mobjEngine.DatabaseExists(strDatabase) Then
            WriteError(objOut, 4060, "Cannot open database """ & strDatabase & """ requested by the login. The login failed.")
            WriteDone(objOut, TOK_DONE, DONE_ERROR, 0, 0)
            Exit Sub
        End If
        mstrDatabase = strDatabase
        mstrLoginDatabase = strDatabase
        WriteEnvChange(objOut, ENV_DATABASE, strDatabase, "master")
        WriteEnvChange(objOut, ENV_COLLATION, Nothing, Nothing)
        Dim objAck As New clsWriter
        objAck.U8(1)
        objAck.Bytes({&H74, 0, 0, 4})
        objAck.BVarChar("SQL Server stand-in")
        objAck.Bytes({15, 0, 7, &HD0})
        WriteToken(objOut, &HAD, objAck)
        mintPacketSize = If(intPacketSize = 0, 4096, Math.Min(Math.Max(intPacketSize, 512), 32767))
        WriteEnvChange(objOut, ENV_PACKETSIZE, mintPacketSize.ToString, "4096")
        WriteDone(objOut, TOK_DONE, 0, 0, 0)
    End Sub

    ''' <summary>RPC: only sp_executesql (by id 10 or by name): statement, declarations, then the values.</summary>
    Private Sub RunRpc(ByVal bytMessage As Byte(), ByVal objOut As clsWriter)
        Dim objIn As New clsReader With {.bytData = bytMessage, .intPos = BitConverter.ToInt32(bytMessage, 0)}
        Dim intNameLength As Integer = objIn.U16
        Dim strProc As String = If(intNameLength = &HFFFF, If(objIn.U16 = 10, "sp_executesql", "#"), objIn.Chars(intNameLength))
        objIn.U16()
        Dim lstValues As New List(Of KeyValuePair(Of String, Object))
        ' A byte of 0x80 or above ends this call (the next call of a batched RPC is not taken).
        While objIn.intPos < bytMessage.Length AndAlso bytMessage(objIn.intPos) < &H80
            Dim strName As String = objIn.Chars(objIn.U8)
            ' The parameter status byte is skipped, so output parameters are never sent back. SQL
            ' Server returns them to the client in RETURNVALUE tokens.
            objIn.U8()
            lstValues.Add(New KeyValuePair(Of String, Object)(strName, ReadValue(objIn)))
        End While
        ' Any procedure other than sp_executesql is refused with error 2812. SQL Server runs any
        ' stored procedure that exists.
        If Not String.Equals(strProc, "sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse lstValues.Count = 0 Then
            Throw New clsSqlError(2812, "Could not find stored procedure '" & strProc & "'.")
        End If
        Dim dicParams As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each kvpValue As KeyValuePair(Of String, Object) In lstValues.Skip(2)
            dicParams(kvpValue.Key) = kvpValue.Value
        Next
        RunBatch(CStr(lstValues(0).Value), dicParams, True, objOut)
    End Sub

    ''' <summary>Runs a batch and writes each outcome: result set, count, database change or error.</summary>
    Private Sub RunBatch(ByVal strSql As String, ByVal dicParams As Dictionary(Of String, Object), ByVal blnRpc As Boolean, ByVal objOut As clsWriter)
        Dim lstResults As List(Of clsResult) = mobjEngine.Execute(mstrDatabase, strSql, dicParams, False)
        Dim intDoneToken As Integer = If(blnRpc, TOK_DONEINPROC, TOK_DONE)
        Dim blnError As Boolean = False
        For intIndex As Integer = 0 To lstResults.Count - 1
            Dim objResult As clsResult = lstResults(intIndex)
            Dim intMore As Integer = If(blnRpc OrElse intIndex < lstResults.Count - 1, DONE_MORE, 0)
            If objResult.strError IsNot Nothing Then
                WriteError(objOut, objResult.intErrorNumber, objResult.strError)
                If Not blnRpc Then WriteDone(objOut, TOK_DONE, DONE_ERROR, 0, 0)
                blnError = True
            ElseIf objResult.strNewDatabase IsNot Nothing Then
                WriteEnvChange(objOut, ENV_DATABASE, objResult.strNewDatabase, objResult.strOldDatabase)
                WriteDone(objOut, intDoneToken, intMore, 0, 0)
            ElseIf objResult.objRows IsNot Nothing Then
                WriteColumns(objOut, objResult)
                For Each objRow As Object() In objResult.objRows
                    objOut.U8(&HD1)
                    For intCol As Integer = 0 To objRow.Length - 1
                        WriteValue(objOut, objResult.intTypes(intCol), objRow(intCol))
                    Next
                Next
                ' Command SELECT (0xC1): the client does not add these rows to RecordsAffected.
                WriteDone(objOut, intDoneToken, intMore Or DONE_COUNT, &HC1, objResult.objRows.Count)
            Else
                WriteDone(objOut, intDoneToken, intMore Or If(objResult.lngAffected >= 0, DONE_COUNT, 0), &HC5, Math.Max(objResult.lngAffected, 0))
            End If
        Next
        If blnRpc Then
            objOut.U8(&H79)
            objOut.U32(0)
            WriteDone(objOut, TOK_DONEPROC, If(blnError, DONE_ERROR, 0), 0, 0)
        ElseIf lstResults.Count = 0 Then
            WriteDone(objOut, TOK_DONE, 0, 0, 0)
        End If
    End Sub

#End Region

#Region "Tokens"

    Private Shared Sub WriteToken(ByVal objOut As clsWriter, ByVal intToken As Integer, ByVal objBody As clsWriter)
        objOut.U8(intToken)
        objOut.U16(CInt(objBody.Length))
        objOut.Bytes(objBody.ToArray)
    End Sub

    ''' <summary>ENVCHANGE; collation and reset take fixed byte values, the others text.</summary>
    Private Shared Sub WriteEnvChange(ByVal objOut As clsWriter, ByVal intType As Integer, ByVal strNew As String, ByVal strOld As String)
        Dim objBody As New clsWriter
        objBody.U8(intType)
        If intType = ENV_COLLATION Then
            objBody.U8(COLLATION.Length)
            objBody.Bytes(COLLATION)
            objBody.U8(0)
        ElseIf intType = ENV_RESETACK Then
            objBody.U8(0)
            objBody.U8(0)
        Else
            objBody.BVarChar(strNew)
            objBody.BVarChar(strOld)
        End If
        WriteToken(objOut, &HE3, objBody)
    End Sub

    Private Shared Sub WriteError(ByVal objOut As clsWriter, ByVal intNumber As Integer, ByVal strMessage As String)
        Dim objBody As New clsWriter
        objBody.U32(intNumber)
        ' Severity is always 16, the state always 1 and the line number field always 1. SQL Server
        ' reports the real severity, state and line of the failing statement in the batch.
        objBody.U8(1)
        objBody.U8(16)
        If strMessage.Length > 4000 Then strMessage = strMessage.Substring(0, 4000)
        objBody.U16(strMessage.Length)
        objBody.Bytes(Encoding.Unicode.GetBytes(strMessage))
        objBody.BVarChar("SQLSTANDIN")
        objBody.BVarChar("")
        objBody.U32(1)
        WriteToken(objOut, &HAA, objBody)
    End Sub

    Private Shared Sub WriteDone(ByVal objOut As clsWriter, ByVal intToken As Integer, ByVal intStatus As Integer, ByVal intCommand As Integer, ByVal lngCount As Long)
        objOut.U8(intToken)
        objOut.U16(intStatus)
        objOut.U16(intCommand)
        objOut.U64(lngCount)
    End Sub

    Private Shared Sub WriteColumns(ByVal objOut As clsWriter, ByVal objResult As clsResult)
        objOut.U8(&H81)
        objOut.U16(objResult.strNames.Length)
        For intCol As Integer = 0 To objResult.strNames.Length - 1
            objOut.U32(0)
            objOut.U16(&H9)
            Select Case objResult.intTypes(intCol)
                Case enmColType.Int : objOut.U8(&H26) : objOut.U8(4)
                Case enmColType.BigInt : objOut.U8(&H26) : objOut.U8(8)
                Case enmColType.Bit : objOut.U8(&H68) : objOut.U8(1)
                Case enmColType.Float : objOut.U8(&H6D) : objOut.U8(8)
                Case enmColType.DateTime : objOut.U8(&H6F) : objOut.U8(8)
                Case enmColType.NVarChar : objOut.U8(&HE7) : objOut.U16(8000) : objOut.Bytes(COLLATION)
                Case enmColType.NVarCharMax : objOut.U8(&HE7) : objOut.U16(&HFFFF) : objOut.Bytes(COLLATION)
                Case enmColType.VarBinary : objOut.U8(&HA5) : objOut.U16(&HFFFF)
            End Select
            Dim strName As String = objResult.strNames(intCol)
            objOut.BVarChar(If(strName.Length > 128, strName.Substring(0, 128), strName))
        Next
    End Sub

    Private Shared Sub WriteValue(ByVal objOut As clsWriter, ByVal intType As enmColType, ByVal objValue As Object)
        Dim blnNull As Boolean = TypeOf objValue Is DBNull
        Select Case intType
            Case enmColType.NVarChar
                If blnNull Then objOut.U16(&HFFFF) : Exit Sub
                Dim bytText As Byte() = Encoding.Unicode.GetBytes(DirectCast(objValue, String))
                objOut.U16(bytText.Length)
                objOut.Bytes(bytText)
            Case enmColType.NVarCharMax, enmColType.VarBinary
                ' PLP: total length, one chunk, terminator.
                If blnNull Then objOut.U64(-1) : Exit Sub
                Dim bytData As Byte() = If(TypeOf objValue Is String, Encoding.Unicode.GetBytes(DirectCast(objValue, String)), DirectCast(objValue, Byte()))
                objOut.U64(bytData.Length)
                If bytData.Length > 0 Then objOut.U32(bytData.Length) : objOut.Bytes(bytData)
                objOut.U32(0)
            Case Else
                If blnNull Then objOut.U8(0) : Exit Sub
                Select Case intType
                    Case enmColType.Int : objOut.U8(4) : objOut.U32(DirectCast(objValue, Integer))
                    Case enmColType.BigInt : objOut.U8(8) : objOut.U64(CLng(objValue))
                    Case enmColType.Bit : objOut.U8(1) : objOut.U8(If(DirectCast(objValue, Boolean), 1, 0))
                    Case enmColType.Float : objOut.U8(8) : objOut.Bytes(BitConverter.GetBytes(DirectCast(objValue, Double)))
                    Case enmColType.DateTime
                        ' Days since 1900-01-01 and 1/300 seconds since midnight.
                        Dim dttValue As Date = DirectCast(objValue, Date)
                        Dim lngTicks As Long = CLng(Math.Round(dttValue.TimeOfDay.TotalMilliseconds * 0.3))
                        Dim intDays As Integer = (dttValue.Date - BASE_DATE).Days
                        If lngTicks >= 25920000 Then intDays += 1 : lngTicks = 0
                        objOut.U8(8) : objOut.U32(intDays) : objOut.U32(lngTicks)
                End Select
        End Select
    End Sub

    ''' <summary>Reads one RPC parameter: TYPE_INFO, then its value (DBNull for NULL). The program
    ''' passes int and nvarchar values; a long statement text may come as ntext.</summary>
    Private Shared Function ReadValue(ByVal objIn As clsReader) As Object
        Dim intType As Integer = objIn.U8
        Dim intLength As Integer
        ' Only NULL, int, intn, nvarchar, nchar and ntext parameters are read, and any other type
        ' gives error 50000 here. SQL Server accepts parameters of every TDS data type.
        Select Case intType
            Case &H1F
                Return DBNull.Value
            Case &H38
                Return objIn.I32
            Case &H26
                objIn.U8()
                intLength = objIn.U8
                If intLength = 0 Then Return DBNull.Value
                Return If(intLength = 8, objIn.I64, If(intLength = 4, objIn.I32, CObj(CInt(objIn.UInt(intLength)))))
            Case &HE7, &HEF
                Dim intMax As Integer = objIn.U16
                objIn.Bytes(5)
                Dim bytData As Byte()
                If intMax = &HFFFF Then
                    bytData = objIn.Plp
                Else
                    intLength = objIn.U16
                    bytData = If(intLength = &HFFFF, Nothing, objIn.Bytes(intLength))
                End If
                Return If(bytData Is Nothing, CObj(DBNull.Value), Encoding.Unicode.GetString(bytData))
            Case &H63
                ' ntext: 4-byte size, collation, 4-byte length.
                objIn.Bytes(9)
                intLength = objIn.I32
                Return If(intLength = -1, CObj(DBNull.Value), Encoding.Unicode.GetString(objIn.Bytes(intLength)))
            Case Else
                Throw New clsSqlError(50000, "The SQL Server stand-in does not take parameters of TDS type 0x" & intType.ToString("X2") & ".")
        End Select
    End Function

#End Region

    ''' <summary>Little-endian writer of a message body.</summary>
    Private Class clsWriter
        Inherits MemoryStream
        Public Sub U8(ByVal intValue As Integer)
            WriteByte(CByte(intValue And &HFF))
        End Sub
        Public Sub U16(ByVal intValue As Integer)
            U8(intValue) : U8(intValue >> 8)
        End Sub
        Public Sub U32(ByVal lngValue As Long)
            For intShift As Integer = 0 To 24 Step 8
                U8(CInt((lngValue >> intShift) And &HFF))
            Next
        End Sub
        Public Sub U64(ByVal lngValue As Long)
            For intShift As Integer = 0 To 56 Step 8
                U8(CInt((lngValue >> intShift) And &HFF))
            Next
        End Sub
        Public Sub Bytes(ByVal bytData As Byte())
            Write(bytData, 0, bytData.Length)
        End Sub
        Public Sub BVarChar(ByVal strValue As String)
            U8(strValue.Length)
            Bytes(Encoding.Unicode.GetBytes(strValue))
        End Sub
    End Class

    ''' <summary>Little-endian reader of a request body.</summary>
    Private Class clsReader
        Public bytData As Byte()
        Public intPos As Integer
        Public Function Bytes(ByVal intCount As Integer) As Byte()
            Dim bytPart(intCount - 1) As Byte
            Array.Copy(bytData, intPos, bytPart, 0, intCount)
            intPos += intCount
            Return bytPart
        End Function
        Public Function UInt(ByVal intCount As Integer) As Long
            Dim lngValue As Long = 0
            For intIndex As Integer = intCount - 1 To 0 Step -1
                lngValue = (lngValue << 8) Or bytData(intPos + intIndex)
            Next
            intPos += intCount
            Return lngValue
        End Function
        Public Function U8() As Integer
            Return CInt(UInt(1))
        End Function
        Public Function U16() As Integer
            Return CInt(UInt(2))
        End Function
        Public Function I32() As Integer
            Return BitConverter.ToInt32(Bytes(4), 0)
        End Function
        Public Function I64() As Long
            Return BitConverter.ToInt64(Bytes(8), 0)
        End Function
        Public Function Chars(ByVal intCount As Integer) As String
            Return Encoding.Unicode.GetString(Bytes(intCount * 2))
        End Function
        ''' <summary>Partially length-prefixed data: total size (-1 = NULL), chunks, a zero chunk.</summary>
        Public Function Plp() As Byte()
            If I64() = -1 Then Return Nothing
            Dim objData As New MemoryStream
            Do
                Dim intChunk As Integer = I32()
                If intChunk = 0 Then Return objData.ToArray
                objData.Write(Bytes(intChunk), 0, intChunk)
            Loop
        End Function
    End Class

End Class
