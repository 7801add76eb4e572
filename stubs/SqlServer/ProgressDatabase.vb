' Stand-in for SQL Server and the Progress Plus database: one SQLite file per database
' (<datafolder>/<name>.db), opened once for each client connection, created and seeded when new.

' One result set: column names and rows of values as SQLite gave them.
Public Class SqlResult
    Public Names As New List(Of String)
    Public Rows As New List(Of Object())
End Class

Public Class ProgressDatabase

    Private Shared m_objCreateLock As New Object
    Private m_objConnection As SqliteConnection
    Private m_blnInTransaction As Boolean = False

    Public Sub New(ByVal strFolder As String, ByVal strName As String)
        Dim strFile As String = Path.Combine(strFolder, strName & ".db")
        SyncLock m_objCreateLock
            Dim blnNew As Boolean = Not File.Exists(strFile)
            ' Journal Mode: Open sets it each time (its default, Delete, would wait for the other connections)
            m_objConnection = New SqliteConnection("Data Source=" & strFile & ";Version=3;Journal Mode=WAL;")
            m_objConnection.Open()
            ' On a locked database, a statement waits at most ten seconds and then fails, while
            ' SQL Server by default waits for a lock with no time limit.
            RunNonQuery("PRAGMA busy_timeout=10000")
            If blnNew Then CreateTables()
        End SyncLock
    End Sub

    Private Sub RunNonQuery(ByVal strSql As String)
        Using objCmd As New SqliteCommand(strSql, m_objConnection)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    ' The Progress Plus tables; a column without a type is TEXT COLLATE NOCASE.
    Private Sub CreateTables()
        Dim strTables() As String = {
            "Contacts (ContactsID, ContactsType, ContactsFirstName, ContactsLastName, AddressName, ContactsTitle, ContactsTelNo, ContactsFaxNo, " &
                "ContactsEmail, ContactsMoblieNo, ContactsPosition, DefaultContact INTEGER, ContactsEmailInvoices INTEGER, DefaultInvoiceContact INTEGER)",
            "Customers (CustID PRIMARY KEY, CustName, CustEmail)",
            "Suppliers (SuppID PRIMARY KEY, SuppName, SuppEmail)",
            "Messages_Message (MessageID INTEGER PRIMARY KEY, MessageType INTEGER, Message, Subject, MessageFrom, MessageFromEmail, TimeSent, Folder, " &
                "Contact, MessageFormat INTEGER, OutlookID)",
            "Messages_Recipients (MessageID INTEGER, Email, RecipientName, RecipientType, Folder, Reminder INTEGER, ReminderTime)",
            "Messages_Associations (AssociationID, AssociationType, AssociationMessageID INTEGER)",
            "SystemNumbers (Document PRIMARY KEY, LastNumber INTEGER)"}
        For Each strTable As String In strTables
            RunNonQuery("CREATE TABLE " & Regex.Replace(strTable, "(\(|, )(\w+)(?=,|\)| PRIMARY)", "$1$2 TEXT COLLATE NOCASE"))
        Next
        RunNonQuery("INSERT INTO Customers VALUES ('ACME01', 'Acme Ltd', 'sales@acme.co.uk'), ('BETA01', 'Beta Engineering', 'info@beta-eng.com')")
        RunNonQuery("INSERT INTO Suppliers VALUES ('STEEL01', 'Steel Supplies Ltd', 'orders@steelsupplies.com'), ('PACK01', 'Pack Right Ltd', 'office@packright.com')")
        RunNonQuery("INSERT INTO Contacts (ContactsID, ContactsType, ContactsFirstName, ContactsLastName, ContactsEmail, AddressName, DefaultContact, " &
            "ContactsEmailInvoices, DefaultInvoiceContact) VALUES ('ACME01', 'C', 'Ann', 'Lee', 'ann.lee@acme.co.uk', 'Default', 0, 0, 0), " &
            "('STEEL01', 'S', 'Bob', 'Stone', 'bob@steelsupplies.com', 'Default', 0, 0, 0)")
    End Sub

    ' Runs SQLite text with named parameters; returns the result sets, and the changed rows in intAffected.
    Public Function Execute(ByVal strSql As String, ByVal colParams As Dictionary(Of String, Object), ByRef intAffected As Integer) As List(Of SqlResult)
        Dim colResults As New List(Of SqlResult)
        Using objCmd As New SqliteCommand(strSql, m_objConnection)
            If colParams IsNot Nothing Then
                For Each objPair As KeyValuePair(Of String, Object) In colParams
                    objCmd.Parameters.Add(New SqliteParameter(objPair.Key, ToSqliteValue(objPair.Value)))
                Next
            End If
            Dim objReader As SqliteDataReader = objCmd.ExecuteReader()
            Try
                Do
                    If objReader.FieldCount > 0 Then
                        Dim objResult As New SqlResult
                        Dim intI As Integer
                        For intI = 0 To objReader.FieldCount - 1
                            objResult.Names.Add(objReader.GetName(intI))
                        Next
                        Do While objReader.Read()
                            Dim objRow(objReader.FieldCount - 1) As Object
                            objReader.GetValues(objRow)
                            objResult.Rows.Add(objRow)
                        Loop
                        colResults.Add(objResult)
                    End If
                Loop While objReader.NextResult()
            Finally
                objReader.Close()
            End Try
            intAffected = objReader.RecordsAffected
        End Using
        Return colResults
    End Function

    Private Shared Function ToSqliteValue(ByVal objValue As Object) As Object
        If objValue Is Nothing Then Return DBNull.Value
        If TypeOf objValue Is Boolean Then Return If(CBool(objValue), 1L, 0L)
        ' Dates are kept as text to the second, so milliseconds are lost, unlike a SQL Server
        ' datetime, which keeps them to about a three-hundredth of a second.
        If TypeOf objValue Is DateTime Then Return CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        If TypeOf objValue Is Single Then Return CDbl(objValue)
        Return objValue
    End Function

    ' dbo.GetNextSystemNumber: the next number of a document's counter (1 for a new document).
    Public Function GetNextSystemNumber(ByVal strDocument As String) As Integer
        Using objCmd As New SqliteCommand("INSERT INTO SystemNumbers (Document, LastNumber) VALUES (@doc, 1) " &
                "ON CONFLICT(Document) DO UPDATE SET LastNumber = LastNumber + 1 RETURNING LastNumber", m_objConnection)
            objCmd.Parameters.Add(New SqliteParameter("@doc", strDocument))
            Return CInt(objCmd.ExecuteScalar())
        End Using
    End Function

    ' BEGIN IMMEDIATE takes the write lock at once, so two writers wait (busy timeout) rather than fail.
    Public Sub BeginTransaction()
        ' A second BeginTransaction just keeps the open one, and a single commit ends it; SQL
        ' Server counts nested BEGIN TRANSACTIONs and commits only at the outermost COMMIT.
        If Not m_blnInTransaction Then RunNonQuery("BEGIN IMMEDIATE")
        m_blnInTransaction = True
    End Sub

    Public Sub CommitTransaction()
        If m_blnInTransaction Then RunNonQuery("COMMIT")
        m_blnInTransaction = False
    End Sub

    Public Sub RollbackTransaction()
        If m_blnInTransaction Then RunNonQuery("ROLLBACK")
        m_blnInTransaction = False
    End Sub

    Public Sub Close()
        Try
            RollbackTransaction()
            m_objConnection.Close()
        Catch ex As Exception
            Console.WriteLine("Error In SqlServer.ProgressDatabase.Close" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

End Class
