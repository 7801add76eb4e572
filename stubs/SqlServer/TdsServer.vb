' Stand-in for SQL Server and the Progress Plus database: a small TDS 7.4 server on 127.0.0.1 for
' Mono's System.Data.SqlClient; the statements run on SQLite (ProgressDatabase).
' Usage: mono SqlServer.exe <port> <user> <password> <datafolder>

Public Module Program

    Friend m_strUser As String
    Friend m_strPassword As String
    Friend m_strDataFolder As String

    Function Main(ByVal args() As String) As Integer
        Try
            If args.Length < 4 Then
                Console.WriteLine("Usage: mono SqlServer.exe <port> <user> <password> <datafolder>")
                Return 1
            End If
            m_strUser = args(1)
            m_strPassword = args(2)
            m_strDataFolder = args(3)
            Directory.CreateDirectory(m_strDataFolder)
            ' It listens on the loopback address only, so unlike SQL Server it takes no
            ' connections from other machines.
            Dim objListener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
            objListener.Start()
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
            Console.Out.Flush()
            Do
                Dim objSession As New TdsSession(objListener.AcceptTcpClient())
                Dim objThread As New Thread(AddressOf objSession.Serve)
                objThread.IsBackground = True
                objThread.Start()
            Loop
        Catch ex As Exception
            Console.WriteLine("Error In SqlServer.Program.Main" & vbCrLf & ex.Message.ToString)
            Return 1
        End Try
    End Function

End Module

' One client connection: reads TDS requests, answers them with token streams.
Public Class TdsSession

    Private Shared ReadOnly m_bytCollation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private m_objClient As TcpClient
    Private m_objStream As NetworkStream
    Private m_objReader As BinaryReader
    Private m_objDatabase As ProgressDatabase
    Private m_intPacketSize As Integer = 4096
    Private m_bytPacketId As Byte = 0
    Private m_lngTransactionId As Long = 0
    Private m_bytIn() As Byte
    Private m_intPos As Integer
    Private m_objOut As MemoryStream
    Private m_intLastDone As Integer

    Public Sub New(ByVal objClient As TcpClient)
        m_objClient = objClient
        m_objStream = objClient.GetStream()
        m_objReader = New BinaryReader(m_objStream)
    End Sub

    Public Sub Serve()
        Try
            Do
                Dim bytType As Byte
                Dim blnReset As Boolean
                m_bytIn = ReadMessage(bytType, blnReset)
                If m_bytIn Is Nothing Then Exit Do
                ' status 0x08: a pooled connection is reused, its session starts afresh
                If blnReset AndAlso m_objDatabase IsNot Nothing Then m_objDatabase.RollbackTransaction()
                ' The reset above only rolls back an open transaction, while SQL Server's reset
                ' also clears the rest of the session, such as temporary tables and SET options.
                m_objOut = New MemoryStream
                m_intLastDone = -1
                m_intPos = 0
                Select Case bytType
                    Case &H12
                        ' PRELOGIN: VERSION, ENCRYPTION 2 (not supported), INSTOPT, THREADID, MARS
                        WBytes(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                                           15, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case &H10
                        If Not Login() Then Exit Do
                        Continue Do
                    Case &H1
                        SkipAllHeaders()
                        ' The batch runs as SQLite SQL after SqlTranslator's few rewrites, so
                        ' other T-SQL, such as TOP or GETDATE(), fails where SQL Server would run
                        ' it.
                        RunSql(Encoding.Unicode.GetString(m_bytIn, m_intPos, m_bytIn.Length - m_intPos), Nothing, &HFD)
                    Case &H3
                        RunRpc()
                    Case &HE
                        RunTransactionRequest()
                    Case &H6
                        ' Each request is answered before the next is read, so an attention only
                        ' gets its acknowledgement and cancels nothing, unlike SQL Server, which
                        ' stops the running request.
                        WriteDone(&HFD, &H20, 0, 0)
                    Case Else
                        WriteError(50000, 16, "Unsupported TDS request type " & bytType)
                        WriteDone(&HFD, 2, 0, 0)
                End Select
                SendReply()
            Loop
        Catch ex As Exception
            Console.WriteLine("Error In SqlServer.TdsSession.Serve" & vbCrLf & ex.Message.ToString)
        Finally
            If m_objDatabase IsNot Nothing Then m_objDatabase.Close()
            m_objClient.Close()
        End Try
    End Sub

    ' ---- packets ----

    ' One request, put together from its packets; Nothing when the client has gone.
    Private Function ReadMessage(ByRef bytType As Byte, ByRef blnReset As Boolean) As Byte()
        Dim objBody As New MemoryStream
        Do
            Dim bytHeader() As Byte = m_objReader.ReadBytes(8)
            If bytHeader.Length < 8 Then Return Nothing
            If objBody.Length = 0 Then
                bytType = bytHeader(0)
                blnReset = (bytHeader(1) And &H8) <> 0
            End If
            Dim intLength As Integer = CInt(bytHeader(2)) * 256 + CInt(bytHeader(3)) - 8
            Dim bytData() As Byte = m_objReader.ReadBytes(intLength)
            If bytData.Length < intLength Then Return Nothing
            objBody.Write(bytData, 0, intLength)
            If (bytHeader(1) And &H1) <> 0 Then Return objBody.ToArray()
        Loop
    End Function

    ' Sends the reply built in m_objOut, split at the packet size; the last DONE loses its MORE flag.
    Private Sub SendReply()
        Dim bytAll() As Byte = m_objOut.ToArray()
        If m_intLastDone >= 0 Then bytAll(m_intLastDone) = CByte(bytAll(m_intLastDone) And &HFE)
        Dim intAt As Integer = 0
        Do
            Dim intLength As Integer = Math.Min(m_intPacketSize - 8, bytAll.Length - intAt)
            Dim bytPacket(intLength + 7) As Byte
            m_bytPacketId = CByte((m_bytPacketId + 1) And &HFF)
            bytPacket(0) = 4
            bytPacket(1) = CByte(If(intAt + intLength >= bytAll.Length, 1, 0))
            bytPacket(2) = CByte((intLength + 8) >> 8)
            bytPacket(3) = CByte((intLength + 8) And &HFF)
            ' Every session puts the same process id in its packet headers, where SQL Server gives
            ' each session its own.
            bytPacket(5) = 51
            bytPacket(6) = m_bytPacketId
            Array.Copy(bytAll, intAt, bytPacket, 8, intLength)
            m_objStream.Write(bytPacket, 0, bytPacket.Length)
            intAt += intLength
        Loop While intAt < bytAll.Length
    End Sub

    ' ---- reading a request (little-endian) ----

    Private Function RBytes(ByVal intCount As Integer) As Byte()
        Dim bytData(intCount - 1) As Byte
        Array.Copy(m_bytIn, m_intPos, bytData, 0, intCount)
        m_intPos += intCount
        Return bytData
    End Function

    Private Function R1() As Integer
        Return RBytes(1)(0)
    End Function

    Private Function R2() As Integer
        Return BitConverter.ToUInt16(RBytes(2), 0)
    End Function

    Private Function R4() As Integer
        Return BitConverter.ToInt32(RBytes(4), 0)
    End Function

    Private Function RString(ByVal intChars As Integer) As String
        Return Encoding.Unicode.GetString(RBytes(intChars * 2))
    End Function

    ' ALL_HEADERS: its first 4 bytes give its length
    Private Sub SkipAllHeaders()
        m_intPos = BitConverter.ToInt32(m_bytIn, 0)
    End Sub

    ' ---- writing the reply ----

    Private Sub WBytes(ByVal bytData() As Byte)
        m_objOut.Write(bytData, 0, bytData.Length)
    End Sub

    Private Sub W1(ByVal intValue As Integer)
        m_objOut.WriteByte(CByte(intValue And &HFF))
    End Sub

    Private Sub W2(ByVal intValue As Integer)
        W1(intValue)
        W1(intValue >> 8)
    End Sub

    Private Sub W4(ByVal intValue As Integer)
        WBytes(BitConverter.GetBytes(intValue))
    End Sub

    Private Sub W8(ByVal lngValue As Long)
        WBytes(BitConverter.GetBytes(lngValue))
    End Sub

    ' B_VARCHAR: length in characters as a byte, then UTF-16
    Private Sub WBVarChar(ByVal strValue As String)
        W1(strValue.Length)
        WBytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    ' Writes a token byte and a length placeholder that EndLength fills in.
    Private Function BeginToken(ByVal intToken As Integer) As Integer
        W1(intToken)
        W2(0)
        Return CInt(m_objOut.Position)
    End Function

    Private Sub EndLength(ByVal intStart As Integer)
        Dim intLength As Integer = CInt(m_objOut.Position) - intStart
        m_objOut.GetBuffer()(intStart - 2) = CByte(intLength And &HFF)
        m_objOut.GetBuffer()(intStart - 1) = CByte(intLength >> 8)
    End Sub

    ' DONE (FD), DONEPROC (FE), DONEINPROC (FF): written with MORE, cleared on the last one sent.
    Private Sub WriteDone(ByVal intToken As Integer, ByVal intStatus As Integer, ByVal intCommand As Integer, ByVal lngRows As Long)
        W1(intToken)
        m_intLastDone = CInt(m_objOut.Position)
        W2(intStatus Or &H1)
        W2(intCommand)
        W8(lngRows)
    End Sub

    Private Sub WriteError(ByVal intNumber As Integer, ByVal intClass As Integer, ByVal strMessage As String)
        Dim intStart As Integer = BeginToken(&HAA)
        W4(intNumber)
        W1(1)
        W1(intClass)
        W2(strMessage.Length)
        WBytes(Encoding.Unicode.GetBytes(strMessage))
        ' The server name is fixed, the procedure name is empty and the line number is always 1,
        ' while SQL Server reports its own name and the line that failed.
        WBVarChar("SQLSERVER")
        WBVarChar("")
        W4(1)
        EndLength(intStart)
    End Sub

    ' ENVCHANGE; new and old values are Strings (B_VARCHAR) or Byte() (B_VARBYTE).
    Private Sub WriteEnvChange(ByVal intType As Integer, ByVal objNew As Object, ByVal objOld As Object)
        Dim intStart As Integer = BeginToken(&HE3)
        W1(intType)
        For Each objValue As Object In New Object() {objNew, objOld}
            If TypeOf objValue Is String Then
                WBVarChar(CStr(objValue))
            Else
                W1(CType(objValue, Byte()).Length)
                WBytes(CType(objValue, Byte()))
            End If
        Next
        EndLength(intStart)
    End Sub

    ' ---- login ----

    Private Function LoginString(ByVal intAt As Integer) As String
        Return Encoding.Unicode.GetString(m_bytIn, BitConverter.ToUInt16(m_bytIn, intAt), BitConverter.ToUInt16(m_bytIn, intAt + 2) * 2)
    End Function

    ' LOGIN7: checks the user, opens the database and sends the reply itself.
    Private Function Login() As Boolean
        Try
            Dim intPacketSize As Integer = BitConverter.ToInt32(m_bytIn, 8)
            Dim strUser As String = LoginString(40)
            Dim intOffset As Integer = BitConverter.ToUInt16(m_bytIn, 44)
            Dim bytPassword(BitConverter.ToUInt16(m_bytIn, 46) * 2 - 1) As Byte
            Dim intI As Integer
            For intI = 0 To bytPassword.Length - 1
                Dim intB As Integer = m_bytIn(intOffset + intI) Xor &HA5
                bytPassword(intI) = CByte(((intB And &HF) << 4) Or (intB >> 4))
            Next
            Dim strDatabase As String = LoginString(68)
            If strDatabase.Length = 0 Then strDatabase = "master"

            ' Only the one login given on the command line is accepted, while SQL Server checks
            ' against all of its logins.
            If String.Compare(strUser, m_strUser, True) <> 0 OrElse Encoding.Unicode.GetString(bytPassword) <> m_strPassword Then
                WriteError(18456, 14, "Login failed for user '" & strUser & "'.")
                WriteDone(&HFD, 2, 0, 0)
                SendReply()
                Return False
            End If
            ' A database name with no file yet gets a new seeded file, whereas SQL Server refuses
            ' a login to a database that does not exist.
            m_objDatabase = New ProgressDatabase(m_strDataFolder, strDatabase)

            WriteEnvChange(1, strDatabase, "master")
            WriteEnvChange(7, m_bytCollation, New Byte() {})
            WriteEnvChange(2, "us_english", "")
            Dim intStart As Integer = BeginToken(&HAD)
            W1(1)
            WBytes(New Byte() {&H74, 0, 0, 4})
            WBVarChar("Microsoft SQL Server")
            WBytes(New Byte() {15, 0, 7, &HD0})
            EndLength(intStart)
            If intPacketSize < 512 OrElse intPacketSize > 32767 Then intPacketSize = 4096
            WriteEnvChange(4, intPacketSize.ToString, m_intPacketSize.ToString)
            WriteDone(&HFD, 0, 0, 0)
            SendReply()
            m_intPacketSize = intPacketSize
            Return True
        Catch ex As Exception
            Console.WriteLine("Error In SqlServer.TdsSession.Login" & vbCrLf & ex.Message.ToString)
            m_objOut = New MemoryStream
            m_intLastDone = -1
            WriteError(4060, 11, "Cannot open the database: " & ex.Message)
            WriteDone(&HFD, 2, 0, 0)
            SendReply()
            Return False
        End Try
    End Function

    ' ---- SQL ----

    ' Runs T-SQL; writes each result set (COLMETADATA, ROWs, DONE) or one DONE with the changed rows.
    Private Function RunSql(ByVal strSql As String, ByVal colParams As Dictionary(Of String, Object), ByVal intDoneToken As Integer) As Boolean
        Try
            Dim intAffected As Integer = -1
            Dim colResults As List(Of SqlResult) = m_objDatabase.Execute(SqlTranslator.Translate(strSql), colParams, intAffected)
            For Each objResult As SqlResult In colResults
                WriteResult(objResult)
                WriteDone(intDoneToken, &H10, &HC1, objResult.Rows.Count)
            Next
            ' A batch without result sets gets one DONE for all its statements, where SQL Server
            ' sends one for each statement.
            If colResults.Count = 0 Then WriteDone(intDoneToken, If(intAffected >= 0, &H10, 0), 0, Math.Max(intAffected, 0))
            Return True
        Catch ex As Exception
            ' Every failing statement reports error number 50000, not the number SQL Server would
            ' give for that error.
            WriteError(50000, 16, ex.Message)
            WriteDone(intDoneToken, 2, 0, 0)
            Return False
        End Try
    End Function

    ' Column types from the values: 1 = bigint (INTN 8), 2 = float (FLTN 8), 0 = nvarchar(max)
    ' (PLP values, so texts of any length fit); mixed numbers give float, numbers and text give text.
    Private Sub WriteResult(ByVal objResult As SqlResult)
        ' Types follow the values, not the declared columns. So a column holding only NULLs, or a
        ' result with no rows, is sent as nvarchar(max), and dates, stored as text, come back as
        ' nvarchar rather than datetime.
        Dim intCount As Integer = objResult.Names.Count
        Dim intKinds(intCount - 1) As Integer
        Dim intI As Integer
        For intI = 0 To intCount - 1
            Dim intKind As Integer = -1
            For Each objRow As Object() In objResult.Rows
                Dim objValue As Object = objRow(intI)
                If IsDBNull(objValue) OrElse objValue Is Nothing Then Continue For
                Dim intThis As Integer = If(TypeOf objValue Is Long OrElse TypeOf objValue Is Integer, 1, If(TypeOf objValue Is Double, 2, 0))
                intKind = If(intKind = -1 OrElse intKind = intThis, intThis, If(intKind > 0 AndAlso intThis > 0, 2, 0))
            Next
            intKinds(intI) = Math.Max(intKind, 0)
        Next

        W1(&H81)
        W2(intCount)
        For intI = 0 To intCount - 1
            W4(0)      ' UserType
            W2(1)      ' Flags: nullable
            Select Case intKinds(intI)
                Case 1 : W1(&H26) : W1(8)
                Case 2 : W1(&H6D) : W1(8)
                Case Else : W1(&HE7) : W2(&HFFFF) : WBytes(m_bytCollation)
            End Select
            WBVarChar(objResult.Names(intI))
        Next

        For Each objRow As Object() In objResult.Rows
            W1(&HD1)
            For intI = 0 To intCount - 1
                Dim objValue As Object = objRow(intI)
                Dim blnNull As Boolean = IsDBNull(objValue) OrElse objValue Is Nothing
                If intKinds(intI) > 0 AndAlso blnNull Then
                    W1(0)
                ElseIf intKinds(intI) = 1 Then
                    W1(8) : W8(Convert.ToInt64(objValue))
                ElseIf intKinds(intI) = 2 Then
                    W1(8) : WBytes(BitConverter.GetBytes(Convert.ToDouble(objValue)))
                ElseIf blnNull Then
                    W8(-1)
                Else
                    ' PLP: total length, one chunk, terminator
                    Dim bytText() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(objValue, CultureInfo.InvariantCulture))
                    W8(bytText.Length)
                    If bytText.Length > 0 Then W4(bytText.Length) : WBytes(bytText)
                    W4(0)
                End If
            Next
        Next
    End Sub

    ' ---- RPC: sp_executesql and dbo.GetNextSystemNumber ----

    Private Sub RunRpc()
        Try
            SkipAllHeaders()
            ' a name, or FFFF and a procedure id (10 = sp_executesql); then 2 option bytes
            Dim intNameLength As Integer = R2()
            Dim strProc As String = If(intNameLength <> &HFFFF, RString(intNameLength), If(R2() = 10, "sp_executesql", "?"))
            R2()
            Dim colNames As New List(Of String)
            Dim colOutput As New List(Of Boolean)
            Dim colValues As New List(Of Object)
            Do While m_intPos < m_bytIn.Length
                colNames.Add(RString(R1()))
                colOutput.Add((R1() And &H1) <> 0)
                colValues.Add(ReadValue())
            Loop
            Dim intI As Integer

            Select Case Regex.Replace(strProc, "^(\[?dbo\]?\.)", "", RegexOptions.IgnoreCase).ToLowerInvariant
                Case "sp_executesql"
                    ' statement, declarations, then the named values
                    Dim colParams As New Dictionary(Of String, Object)
                    For intI = 2 To colNames.Count - 1
                        colParams(colNames(intI)) = colValues(intI)
                    Next
                    If RunSql(CStr(colValues(0)), colParams, &HFF) Then
                        W1(&H79) : W4(0)
                        WriteDone(&HFE, 0, 0, 0)
                    Else
                        WriteDone(&HFE, 2, 0, 0)
                    End If
                Case "getnextsystemnumber"
                    Dim strDocument As String = CStr(colValues(0))
                    For intI = 0 To colNames.Count - 1
                        If String.Compare(colNames(intI), "@strDocument", True) = 0 Then strDocument = CStr(colValues(intI))
                    Next
                    Dim intNumber As Integer = m_objDatabase.GetNextSystemNumber(strDocument)
                    W1(&H79) : W4(0)
                    For intI = 0 To colNames.Count - 1
                        If colOutput(intI) Then
                            ' RETURNVALUE: ordinal, name, status, UserType, Flags, int TYPE_INFO, value
                            W1(&HAC) : W2(intI) : WBVarChar(colNames(intI)) : W1(1) : W4(0) : W2(1)
                            W1(&H26) : W1(4) : W1(4) : W4(intNumber)
                        End If
                    Next
                    WriteDone(&HFE, 0, 0, 0)
                Case Else
                    ' Only sp_executesql and GetNextSystemNumber run; any other procedure gets
                    ' error 2812, though SQL Server would run any procedure it holds.
                    WriteError(2812, 16, "Could not find stored procedure '" & strProc & "'.")
                    WriteDone(&HFE, 2, 0, 0)
            End Select
        Catch ex As Exception
            WriteError(50000, 16, ex.Message)
            WriteDone(&HFE, 2, 0, 0)
        End Try
    End Sub

    ' A parameter's TYPE_INFO and value: INTN, BITN, FLTN, DATETIMN, NVARCHAR (also PLP), NTEXT, NULL.
    Private Function ReadValue() As Object
        Dim intType As Integer = R1()
        Select Case intType
            Case &H1F
                Return DBNull.Value
            Case &H26, &H68, &H6D, &H6F
                R1()
                Dim intLength As Integer = R1()
                Dim bytData() As Byte = RBytes(intLength)
                If intLength = 0 Then Return DBNull.Value
                If intType = &H68 Then Return bytData(0) <> 0
                If intType = &H6D Then Return If(intLength = 4, CDbl(BitConverter.ToSingle(bytData, 0)), BitConverter.ToDouble(bytData, 0))
                If intType = &H6F AndAlso intLength = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(bytData, 0)).AddMinutes(BitConverter.ToUInt16(bytData, 2))
                If intType = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(bytData, 0)).AddMilliseconds(Math.Round(BitConverter.ToInt32(bytData, 4) * 10 / 3.0))
                Select Case intLength
                    Case 1 : Return CInt(bytData(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(bytData, 0))
                    Case 4 : Return BitConverter.ToInt32(bytData, 0)
                    Case Else : Return BitConverter.ToInt64(bytData, 0)
                End Select
            Case &HE7
                Dim intMax As Integer = R2()
                RBytes(5)
                If intMax <> &HFFFF Then
                    Dim intLength As Integer = R2()
                    If intLength = &HFFFF Then Return DBNull.Value
                    Return RString(intLength \ 2)
                End If
                ' PLP: 8-byte total length (all ones for NULL), chunks with 4-byte lengths, ended by 0
                If BitConverter.ToInt64(RBytes(8), 0) = -1 Then Return DBNull.Value
                Dim objText As New StringBuilder
                Dim intChunk As Integer = R4()
                Do While intChunk > 0
                    objText.Append(RString(intChunk \ 2))
                    intChunk = R4()
                Loop
                Return objText.ToString
            Case &H63
                R4()
                RBytes(5)
                Dim intLength As Integer = R4()
                If intLength < 0 Then Return DBNull.Value
                Return RString(intLength \ 2)
            Case Else
                ' Other parameter types, such as decimal or uniqueidentifier, end the call with an
                ' error, while SQL Server accepts them.
                Throw New Exception("Unsupported parameter type 0x" & Hex(intType))
        End Select
    End Function

    ' ---- transaction manager: 5 BEGIN, 7 COMMIT, 8 ROLLBACK ----

    Private Sub RunTransactionRequest()
        Try
            SkipAllHeaders()
            Dim bytOld() As Byte = BitConverter.GetBytes(m_lngTransactionId)
            ' The isolation level and name of a BEGIN request are not read, and any other request
            ' type, such as a savepoint, gets a plain DONE with nothing done.
            Select Case R2()
                Case 5
                    m_objDatabase.BeginTransaction()
                    m_lngTransactionId += 1
                    WriteEnvChange(8, BitConverter.GetBytes(m_lngTransactionId), New Byte() {})
                Case 7
                    m_objDatabase.CommitTransaction()
                    WriteEnvChange(9, New Byte() {}, bytOld)
                Case 8
                    m_objDatabase.RollbackTransaction()
                    WriteEnvChange(10, New Byte() {}, bytOld)
            End Select
            WriteDone(&HFD, 0, 0, 0)
        Catch ex As Exception
            WriteError(50000, 16, ex.Message)
            WriteDone(&HFD, 2, 0, 0)
        End Try
    End Sub

End Class
