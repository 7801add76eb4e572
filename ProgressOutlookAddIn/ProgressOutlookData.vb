' Models an e-mail message with its recipients and linked records, plus the people and contacts it
' can go to, and writes these to SQL Server. ProgressMessage.Save opens a connection and a
' transaction and inserts the message row. It then hands the same connection, transaction and new
' id to MessageRecipients.Save and MessageAssociations.Save, so all rows commit or roll back
' together. The two collection saves never commit; they rethrow so that the owner's rollback runs.
' Contact.Save follows the same pattern on Contacts, calling Person.ContactExists before it
' inserts.
Imports Microsoft.SqlServer
Imports Microsoft.SqlServer.Types
Imports Microsoft.SqlServer.Server
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Windows.Forms
Imports ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks
Imports ProgressPlusCommon.TORSATRAObjects.BMSDBHelper

''' <summary>
''' One address a message went to, with the folder and reminder settings stored beside it. MessageID
''' stays 0 in every constructor, and MessageRecipients.Save writes the id it is given rather than
''' this property.
''' </summary>
<Serializable()> _
Public Class MessageRecipient

    'Class properties
    Public Property MessageID As Long
    Public Property Email As String
    Public Property RecipientName As String
    Public Property RecipientType As String
    Public Property Folder As String
    Public Property Reminder As Boolean
    ''' <summary>
    ''' Nothing means no reminder time; it is passed to SQLNullableDateInput when saved.
    ''' </summary>
    Public Property ReminderTime As Nullable(Of DateTime)

    ' Base Class Methods

    'Creaton code for default empty object
    Public Sub New()
        Try
            MessageID = 0
            Email = ""
            RecipientName = ""
            RecipientType = ""
            Folder = ""
            Reminder = False
            ReminderTime = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
    End Sub

    'Creation code from addrinfo grid
    Public Sub New(ByVal rowEx As Janus.Windows.GridEX.GridEXRow)
        ' Builds a recipient from a grid row's Email and contact name cells, defaulting to type
        ' "to" and folder "Archive". An error is shown rather than rethrown, so the caller gets an
        ' object holding whatever fields were set before the failure.
        Try
            MessageID = 0
            Email = rowEx.Cells("Email").Value
            ' First and last names are joined with a space and not trimmed, so an empty first name
            ' leaves a leading space.
            RecipientName = rowEx.Cells("ContactsFirstName").Value & " " & rowEx.Cells("ContactsLastName").Value
            RecipientType = "to"
            Folder = "Archive"
            Reminder = False
            ReminderTime = Nothing
        Catch ex As Exception
            MsgBox("Error In ProgressPlus.MessageRecipient.New" & vbNewLine & ex.Message.ToString)
        End Try
    End Sub

    'From addrinfo datatable row
    Public Sub New(ByVal row As DataRow)
        Try
            MessageID = 0
            ' Unlike the grid version, the address goes through NullToValue with "" as the
            ' fallback.
            Email = NullToValue(row("Email"), "")
            RecipientName = row("ContactsFirstName") & " " & row("ContactsLastName")
            RecipientType = "to"
            Folder = "Archive"
            Reminder = False
            ReminderTime = Nothing
        Catch ex As Exception
            MsgBox("Error In ProgressPlus.MessageRecipient.New" & vbNewLine & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a recipient from a bare address that serves as both Email and RecipientName.
    ''' </summary>
    Public Sub New(ByVal strMyEmail As String)
        Try
            MessageID = 0
            ' In VB, Nothing compares equal to "", so both a null and an empty argument store "-"
            ' in Email and RecipientName.
            If strMyEmail = "" Then
                Email = "-"
                RecipientName = "-"
            Else
                Email = strMyEmail
                RecipientName = strMyEmail
            End If
            RecipientType = "to"
            Folder = "Archive"
            Reminder = False
            ReminderTime = Nothing
        Catch ex As Exception
            MsgBox("Error In ProgressPlus.MessageRecipient.New" & vbNewLine & ex.Message.ToString)
        End Try
    End Sub

End Class

''' <summary>
''' Typed wrapper over CollectionBase holding a message's recipients in insertion order.
''' </summary>
<Serializable()> _
Public Class MessageRecipients
    Inherits CollectionBase


    Public Sub Add(ByVal item As MessageRecipient)
        List.Add(item)
    End Sub

    Public Sub Remove(ByVal item As MessageRecipient)
        List.Remove(item)
    End Sub
    Default Public Property Item(ByVal index As Integer) As MessageRecipient
        Get
            Return CType(List(index), MessageRecipient)
        End Get
        Set(ByVal value As MessageRecipient)
            List(index) = value
        End Set
    End Property

#Region "Save Data"
    ''' <summary>
    ''' Writes the recipients under lngID on the caller's connection and transaction without
    ''' committing. When blnFromSend is False, only the first recipient is written; when True, every
    ''' one is written.
    ''' </summary>
    Public Sub Save(ByVal lngID As Long, ByVal tmpCon As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, _
                        ByVal blnFromSend As Boolean)

        Dim item As MessageRecipient
        Dim strSQL As String

        Try
            ' Existing rows for this id are removed first, so saving the same id twice replaces
            ' the recipient rows instead of adding to them.
            strSQL = "DELETE FROM Messages_Recipients WHERE MessageID = " & lngID
            SQLExecute(tmpCon, strSQL, sqlTrans, 300)

            If blnFromSend = False Then
                ' Me(0) needs at least one recipient; on an empty collection the index throws, the
                ' error is rethrown and ProgressMessage.Save rolls everything back.
                With Me(0)
                    strSQL = "IF NOT EXISTS (SELECT * FROM Messages_Recipients WHERE MessageID = " & lngID & " AND Email = " & SQLStringInput(.Email, True, False) & _
                    ") INSERT INTO Messages_Recipients (MessageID, Email, RecipientName, RecipientType, Folder, Reminder, ReminderTime) VALUES (" & _
                    lngID & ", " & SQLStringInput(.Email, True, False) & ", " & SQLStringInput(.RecipientName, True, False) & ", " & SQLStringInput(.RecipientType, True, False) & _
                    ", " & SQLStringInput(.Folder, False, False) & ", " & SQLBooleanInput(.Reminder) & ", " & SQLNullableDateInput(.ReminderTime) & ") "
                    SQLExecute(tmpCon, strSQL, sqlTrans, 300)
                End With
            Else
                For Each item In Me
                    With item
                        ' The IF NOT EXISTS check runs in the same batch, so a repeated address in
                        ' the list yields one row. For example, two entries for the same Email
                        ' keep only the first entry's name, type and folder.
                        strSQL = "IF NOT EXISTS (SELECT * FROM Messages_Recipients WHERE MessageID = " & lngID & " AND Email = " & SQLStringInput(.Email, True, False) & _
                        ") INSERT INTO Messages_Recipients (MessageID, Email, RecipientName, RecipientType, Folder, Reminder, ReminderTime) VALUES (" & _
                        lngID & ", " & SQLStringInput(.Email, True, False) & ", " & SQLStringInput(.RecipientName, True, False) & ", " & SQLStringInput(.RecipientType, True, False) & _
                        ", " & SQLStringInput(.Folder, False, False) & ", " & SQLBooleanInput(.Reminder) & ", " & SQLNullableDateInput(.ReminderTime) & ") "
                        SQLExecute(tmpCon, strSQL, sqlTrans, 300)
                    End With
                Next
            End If

        Catch ex As SqlException
            ' Both handlers rethrow so that the caller, which owns the transaction, decides on
            ' rollback.
            Throw ex

        Catch ex As Exception
            Throw ex

        End Try
    End Sub
#End Region
End Class


''' <summary>
''' Links a message to another record identified by ID and Type. MessageID is set to 0 here, and
''' MessageAssociations.Save uses the id passed to it instead.
''' </summary>
<Serializable()> _
Public Class MessageAssociation

    'Class properties
    Public Property ID As String
    Public Property Type As String
    Public Property MessageID As Long

    ' Base Class Methods

    Public Sub New(ByVal strCompanyID As String, ByVal strType As String)

        ID = strCompanyID
        Type = strType
        MessageID = 0

    End Sub


End Class

<Serializable()> _
Public Class MessageAssociations
    Inherits CollectionBase


    Public Sub Add(ByVal item As MessageAssociation)
        List.Add(item)
    End Sub

    Public Sub Remove(ByVal item As MessageAssociation)
        List.Remove(item)
    End Sub
    Default Public Property Item(ByVal index As Integer) As MessageAssociation
        Get
            Return CType(List(index), MessageAssociation)
        End Get
        Set(ByVal value As MessageAssociation)
            List(index) = value
        End Set
    End Property

#Region "Save Data"
    ''' <summary>
    ''' Writes the associations under lngID in the caller's transaction. When blnFromSend is False,
    ''' only the first is written; when True, all are written. There is no delete or existence check
    ''' first, so each call adds rows, and a pair listed twice is stored twice.
    ''' </summary>
    Public Sub Save(ByVal lngID As Long, ByVal tmpCon As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, _
                        ByVal blnFromSend As Boolean)

        Dim item As MessageAssociation
        Dim strSQL As String

        Try

            If blnFromSend = False Then
                ' As with recipients, an empty collection makes Me(0) throw. The error is rethrown
                ' and the whole message save is undone.
                With Me(0)
                    strSQL = "INSERT INTO Messages_Associations (AssociationID, AssociationType, AssociationMessageID) VALUES (" & _
                    SQLStringInput(.ID, False, False) & ", " & SQLStringInput(.Type, True, False) & ", " & lngID & ") "
                    SQLExecute(tmpCon, strSQL, sqlTrans, 300)
                End With
            Else
                For Each item In Me
                    With item
                        strSQL = "INSERT INTO Messages_Associations (AssociationID, AssociationType, AssociationMessageID) VALUES (" & _
                        SQLStringInput(.ID, False, False) & ", " & SQLStringInput(.Type, True, False) & ", " & lngID & ") "
                        SQLExecute(tmpCon, strSQL, sqlTrans, 300)
                    End With
                Next
            End If

        Catch ex As SqlException
            ' Rethrown for the owning transaction's rollback, matching MessageRecipients.Save.
            Throw ex

        Catch ex As Exception
            Throw ex

        End Try
    End Sub
#End Region
End Class


''' <summary>
''' Base Person interface class 
''' </summary>
Public MustInherit Class Person

    Public Property FirstName As String
    Public Property LastName As String
    ''' <summary>
    ''' Created empty by the constructor, so Title.Title can be read without a null check.
    ''' </summary>
    Public Property Title As Title
    Public Property AddressName As String
    Public Property TelNo As String        'Dependant on job title/function
    Public Property FaxNo As String        'Dependant on job title/function
    Public Property Email As String
    Public Property MobileNo As String     'Mobile Phone Number attached to job title
    ''' <summary>
    ''' Always given an instance by the constructor; the class has no members to read.
    ''' </summary>
    Public Property Address As Address     'Primary address only (if employee address is different from primary customer address pick up at user level)


     ' Base Class Methods
    Public Sub New()

        MyBase.New()

        FirstName = ""
        LastName = ""
        Me.Title = New Title
        MobileNo = ""
        TelNo = ""
        FaxNo = ""
        Email = ""
        ' "Default" is what Contact.Save writes to AddressName unless it is changed.
        AddressName = "Default"
        Me.Address = New Address
    End Sub

    ''' <summary>
    ''' Get Full Name (helper function)
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetFullName() As String

        ' Preset so that the function returns an empty string if the join below fails.
        GetFullName = ""

        Try
            ' Trim drops the joining space when one part is empty, e.g. "Ann" & " " & "" becomes
            ' "Ann".
            GetFullName = Trim(FirstName & " " & LastName)

        Catch ex As Exception
            MsgBox("Error In ProgressPlus.Person.GetFullName" & vbNewLine & ex.Message.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Looks for a Contacts row matching id, type and the first and last name columns joined with a
    ''' single space. strName must therefore be built the same way, untrimmed.
    ''' </summary>
    Public Shared Function ContactExists(ByVal strID As String, ByVal strType As String, ByVal strName As String, ByVal tmpCon As SqlClient.SqlConnection, _
                                         Optional ByVal sqlTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim strSQL As String

        Try
            strSQL = "SELECT * FROM Contacts WHERE ContactsID = " & SQLStringInput(strID, False, False) & _
                        " AND ContactsType = " & SQLStringInput(strType, True, False) & _
                        " AND ContactsFirstName + ' ' + ContactsLastname = " & SQLStringInput(strName, False, False)

            ' The result is False only when getRowValue returns an empty string; any other result
            ' counts as a match.
            If getRowValue(tmpCon, strSQL, sqlTrans, 300) = "" Then Return False

            Return True

        Catch ex As SqlException
            Throw ex

        Catch ex As Exception
            Throw ex

        End Try
    End Function
End Class


''' <summary>
''' Contact class, inherited from Person (abstract base class) 
''' </summary>
Public Class Contact
    Inherits Person

    Public Property ID As String
    Public Property Type As String
    ''' <summary>
    ''' Written to the DefaultContact column by Save, together with the two flags below.
    ''' </summary>
    Public Property DefaultContact As Boolean
    Public Property DefaultInvoiceContact As Boolean
    Public Property Position As String
    Public Property EmailInvoice As Boolean


    ' Basic class creation methods
    Public Sub New()
        MyBase.New()

        Try
            ID = ""
            ' Type starts as Nothing rather than ""; it is passed to SQLStringInput as is in
            ' ContactExists and Save.
            Type = Nothing
            DefaultContact = False
            DefaultInvoiceContact = False
            Position = ""
            EmailInvoice = False

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Save details to database.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save()
        Dim strSQL As String
        ' The transaction is begun on this connection and is used by every command in Save.
        Dim tmpCon As SqlConnection = g_cnn.Open
        Dim sqlTrans As SqlTransaction = tmpCon.BeginTransaction

        Try
            ' The check, insert and update share one transaction, so a new contact is never
            ' left inserted without its details.
            ' The names are joined untrimmed, as ContactExists joins the columns, so a contact
            ' with one name empty is still found.
            If Person.ContactExists(ID, Type, FirstName & " " & LastName, tmpCon, sqlTrans) = False Then
                ' Only the key columns are inserted; the update that follows fills in every other
                ' column of the same row.
                strSQL = "INSERT INTO Contacts (ContactsID, ContactsType, ContactsFirstName, ContactsLastName) VALUES (" & _
                    SQLStringInput(ID, False, False) & "," & SQLStringInput(Type, True, False) & "," & SQLStringInput(FirstName, False, False) & "," & SQLStringInput(LastName, False, False) & ");"

                SQLExecute(tmpCon, strSQL, sqlTrans, 300)

            End If

            With Me
                ' The WHERE clause matches the current ID, Type and names, so setting the names in
                ' SET never changes them. After a name change, ContactExists finds no match and a
                ' new row is inserted and then updated, leaving the old row in place.
                strSQL = "Update Contacts SET ContactsFirstName = " & SQLStringInput(.FirstName, False, False) & _
                    ", ContactsLastname = " & SQLStringInput(.LastName, False, False) & _
                    ", AddressName = " & SQLStringInput(.AddressName, True, False) & _
                    ", ContactsTitle = " & SQLStringInput(.Title.Title, True, False) & _
                    ", ContactsTelNo = " & SQLStringInput(.TelNo, True, False) & _
                    ", ContactsFaxNo = " & SQLStringInput(.FaxNo, True, False) & _
                    ", ContactsEmail = " & SQLStringInput(.Email, True, False) & _
                    ", ContactsMoblieNo = " & SQLStringInput(.MobileNo, True, False) & _
                    ", ContactsPosition = " & SQLStringInput(.Position, True, False) & _
                    ", DefaultContact = " & SQLBooleanInput(.DefaultContact) & _
                    ", ContactsEmailInvoices = " & SQLBooleanInput(.EmailInvoice) & _
                    ", DefaultInvoiceContact = " & SQLBooleanInput(.DefaultInvoiceContact) & _
                    " WHERE ContactsID = " & SQLStringInput(ID, False, False) & _
                        " AND ContactsType = " & SQLStringInput(Type, True, False) & _
                        " AND ContactsFirstName = " & SQLStringInput(FirstName, False, False) & _
                        " AND ContactsLastName = " & SQLStringInput(LastName, False, False) & ";"
            End With
            SQLExecute(tmpCon, strSQL, sqlTrans, 300)

            ' Commit happens only after both the insert and the update succeed.
            sqlTrans.Commit()

        Catch ex As Exception
            ' The error is rolled back and shown but not rethrown, so the caller gets no signal
            ' that the save failed.
            sqlTrans.Rollback()
            MsgBox("Error In ProgressPlus.Contact.Save" & vbNewLine & ex.Message.ToString)

        Finally
            ' In a Finally block, so the connection is closed after both commit and rollback.
            tmpCon.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Updates only ContactsEmail on the row matched by ID, Type and both names. It never inserts,
    ''' so nothing is written when the contact does not exist yet.
    ''' </summary>
    Public Sub Save(blnContactEmail As Boolean)
        Dim strSQL As String
        Dim tmpCon As SqlConnection = g_cnn.Open
        Dim sqlTrans As SqlTransaction = tmpCon.BeginTransaction

        Try
            With Me
                strSQL = "Update Contacts SET ContactsEmail = " & SQLStringInput(.Email, True, False) & _
                    " WHERE ContactsID = " & SQLStringInput(ID, False, False) & _
                        " AND ContactsType = " & SQLStringInput(Type, True, False) & _
                        " AND ContactsFirstName = " & SQLStringInput(FirstName, False, False) & _
                        " AND ContactsLastName = " & SQLStringInput(LastName, False, False) & ";"
            End With
            SQLExecute(tmpCon, strSQL, sqlTrans, 300)

            sqlTrans.Commit()

        Catch ex As Exception
            ' Same handling as the full Save: roll back, show the message and swallow the error.
            sqlTrans.Rollback()
            MsgBox("Error In ProgressPlus.Contact.Save" & vbNewLine & ex.Message.ToString)

        Finally
            tmpCon.Close()

        End Try


    End Sub

End Class


''' <summary>
''' Contains data for salution field
''' </summary>
Public Class Title

    Public Property Title As String
    Public Property OriginalName As String

    ' Base Class Methods

    'Creaton code for default empty object
    Public Sub New()
        Try
            Title = ""
            ' Copies the starting Title, so both properties begin as the empty string.
            OriginalName = Title

        Catch ex As Exception
            MsgBox("Error In ProgressPlus.EmployeeTitle.New" & vbNewLine & ex.Message.ToString)
        End Try
    End Sub
End Class


''' <summary>
''' A person's primary address; nothing reads its details yet.
''' </summary>
Public Class Address
End Class


''' <summary>
''' One e-mail filed in Messages_Message, with its recipients and the records it is linked to.
''' </summary>
Public Class ProgressMessage

    Public Property MessageID As Long
    ''' <summary>
    ''' Stored as its integer value by Save.
    ''' </summary>
    Public Property MessageType As MessageType
    Public Property Message As String
    Public Property Subject As String
    Public Property MessageFrom As String
    Public Property MessageFromEmail As String
    Public Property TimeSent As DateTime
    Public Property Folder As String
    Public Property Contact As String
    Public Property MessageFormat As EmailMessageFormat
    Public Property OutlookID As String
    Public Property Recipients As MessageRecipients
    Public Property Associations As MessageAssociations

    ' Base Class Methods
    Public Sub New()
        MessageID = 0
        MessageType = MessageType.Email
        Message = ""
        Subject = ""
        MessageFrom = ""
        MessageFromEmail = ""
        ' Set to the local time when the object is built, not when it is saved; callers overwrite
        ' it for a real send time.
        TimeSent = Now
        Folder = ""
        Contact = ""
        MessageFormat = EmailMessageFormat.Plain
        OutlookID = ""
        ' Both collections start empty. Save with blnFromSend False indexes the first item of
        ' each, so the caller must add at least one recipient and one association first.
        Recipients = New MessageRecipients
        Associations = New MessageAssociations
    End Sub

    ''' <summary>
    ''' Writes the message under the next "Messages" number, then its recipients and associations,
    ''' in one transaction of its own, and sets glb_EmailSaved. On an error the work is rolled back
    ''' and the error shown.
    ''' </summary>
    Public Sub Save(ByVal blnFromSend As Boolean)
        Dim objCmd As SqlCommand
        Dim tmpCon As SqlConnection = g_cnn.Open
        Dim sqlTrans As SqlTransaction = tmpCon.BeginTransaction

        ' Cleared before any work, so a failed or rolled-back save leaves it False.
        glb_EmailSaved = False
        Try
            ' The id is taken inside the transaction before any insert; the recipient and
            ' association rows are keyed by it.
            MessageID = GetNextNumber("Messages", tmpCon, sqlTrans)

            ' Unlike the other statements here, the message row uses parameters, so the body and
            ' subject are passed as values rather than spliced into the SQL text.
            objCmd = New SqlCommand("INSERT INTO Messages_Message (MessageID, MessageType, Message, Subject, MessageFrom, MessageFromEmail, TimeSent, Folder, Contact, MessageFormat, OutlookID)" & _
                " VALUES (@MessageID, @MessageType, @Message, @Subject, @MessageFrom, @MessageFromEmail, @TimeSent, @Folder, @Contact, @MessageFormat, @OutlookID)", tmpCon, sqlTrans)
            With objCmd.Parameters
                .AddWithValue("@MessageID", MessageID)
                ' Both enums go to the database as their integer values through CInt.
                .AddWithValue("@MessageType", CInt(MessageType))
                .AddWithValue("@Message", Message)
                .AddWithValue("@Subject", Subject)
                .AddWithValue("@MessageFrom", MessageFrom)
                .AddWithValue("@MessageFromEmail", MessageFromEmail)
                .AddWithValue("@TimeSent", TimeSent)
                .AddWithValue("@Folder", Folder)
                .AddWithValue("@Contact", Contact)
                .AddWithValue("@MessageFormat", CInt(MessageFormat))
                .AddWithValue("@OutlookID", OutlookID)
            End With
            objCmd.ExecuteNonQuery()

            ' Recipients are saved before associations; either one throwing jumps to the rollback
            ' below and discards the message row too.
            Recipients.Save(MessageID, tmpCon, sqlTrans, blnFromSend)
            Associations.Save(MessageID, tmpCon, sqlTrans, blnFromSend)

            sqlTrans.Commit()
            ' Set only after a successful commit.
            glb_EmailSaved = True

        Catch ex As Exception
            sqlTrans.Rollback()
            MsgBox("Error In ProgressPlus.ProgressMessage.Save" & vbNewLine & ex.Message.ToString)

        Finally
            ' Runs after commit or rollback, so the connection opened at the start of Save is
            ' always closed.
            tmpCon.Close()

        End Try
    End Sub

End Class
