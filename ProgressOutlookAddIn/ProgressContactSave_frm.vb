' Files an Outlook mail item in Progress against the Customer and Supplier contacts whose email
' matches its recipients. On load it looks up contacts for every recipient address and lists the
' matches in a grid with an Include tick column. When each checked recipient matched exactly one
' contact, it ticks every row and saves at once without waiting for the user. The Email button
' builds one ProgressMessage from the mail item plus the strMyEmailAddress and strDateSent
' properties, attaches each ticked contact as a recipient and association, and saves it once. Load
' and the Close button set blnSendEmail: False when the user declines or closes, True once
' matching goes ahead.
Option Explicit On

Imports ProgressPlusCommon

Public Class ProgressContactSave_frm
    ''' <summary>
    ''' Rebuilt fresh on each btnEmail_Click call, so nothing carries over between saves.
    ''' </summary>
    Dim objMessage As ProgressMessage
    ''' <summary>
    ''' Mail item given to the constructor; its recipients drive the contact lookup, and its body,
    ''' subject and EntryID fill the saved message.
    ''' </summary>
    Dim olMailItem As Microsoft.Office.Interop.Outlook.MailItem

    ''' <summary>
    ''' Set when the user agrees to send with no matching contact; btnEmail_Click then saves nothing
    ''' and Load closes the form straight away.
    ''' </summary>
    Dim blnSendNoContact As Boolean = False
    Dim blnFromRecord As Boolean = False 'If triggered by new email arriving

    Private m_strFromEmail As String
    Private m_strToEmail As String
    Private m_strSubject As String
    Private m_strBody As String
    Private m_strDateReceived As String
    Private m_strMyEmailAddress As String
    Private m_strDateSent As String

    ''' <summary>
    ''' Used as both sender name and sender email of the saved message; set it, with strDateSent,
    ''' before the form is shown, because Load may save immediately.
    ''' </summary>
    Public Property strMyEmailAddress() As String
        Get
            Return Me.m_strMyEmailAddress
        End Get
        Set(ByVal value As String)
            Me.m_strMyEmailAddress = value
        End Set
    End Property

    Public Property strFromEmail() As String
        Get
            Return Me.m_strFromEmail
        End Get
        Set(ByVal value As String)
            Me.m_strFromEmail = value
        End Set
    End Property

    Public Property strToEmail() As String
        Get
            Return Me.m_strToEmail
        End Get
        Set(ByVal value As String)
            Me.m_strToEmail = value
        End Set
    End Property

    Public Property strSubject() As String
        Get
            Return Me.m_strSubject
        End Get
        Set(ByVal value As String)
            Me.m_strSubject = value
        End Set
    End Property

    Public Property strBody() As String
        Get
            Return Me.m_strBody
        End Get
        Set(ByVal value As String)
            Me.m_strBody = value
        End Set
    End Property

    Public Property strDateReceived() As String
        Get
            Return Me.m_strDateReceived
        End Get
        Set(ByVal value As String)
            Me.m_strDateReceived = value
        End Set
    End Property

    ''' <summary>
    ''' Copied as a string into the message's TimeSent when saving.
    ''' </summary>
    Public Property strDateSent() As String
        Get
            Return Me.m_strDateSent
        End Get
        Set(ByVal value As String)
            Me.m_strDateSent = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the mail item and flag; every lookup waits until Load.
    ''' </summary>
    Sub New(ByVal olMailItem As Microsoft.Office.Interop.Outlook.MailItem, ByVal blnFromRecord As Boolean)

        ' This call is required by the designer.
        Try
            InitializeComponent()
            Me.olMailItem = olMailItem
            Me.blnFromRecord = blnFromRecord

            ' Add any initialization after the InitializeComponent() call.

        Catch Ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.New" & vbCrLf & Ex.Message.ToString)
        End Try

    End Sub
    Private Sub ProgressContactSave_frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strPeopleFilterWhere As String = ""
        Dim strCompanyFilterWhere As String = ""
        Dim blnHasOne As Boolean = False
        Dim blnNotFirstPerson As Boolean = False

        ' Opened outside the Try so Finally can close it; a failure to open is not caught here.
        Dim cn As SqlClient.SqlConnection = g_cnn.Open

        Try
            Dim strSQL As String = ""

            'First ensure that we actually have contacts with these email addresses
            For int As Integer = 1 To olMailItem.Recipients.Count

                Dim strEmail As String = olMailItem.Recipients.Item(int).Address

                ' Counting goes recipient by recipient until the first one that does not match
                ' exactly one contact, after which blnHasOne stays False. Example: recipients A (1
                ' match), B (2 matches), C (1 match): A sets True, B sets False and stops
                ' counting, C is never counted, so there is no auto-save.
                If blnNotFirstPerson = False Then
                    strSQL = "SELECT COUNT(Contacts.ContactsEmail) AS Email FROM Contacts WHERE ContactsEmail = " & TORSATRAObjects.TORSATRADataChecks.SQLStringInput(strEmail, True, False) & ""

                    If TORSATRAObjects.BMSDBHelper.getRowValue(cn, strSQL, 300) = 1 Then
                        blnHasOne = True
                    Else
                        blnHasOne = False
                        blnNotFirstPerson = True
                    End If
                End If

                ' Each recipient adds an "email AND type" term joined by OR; AND binds tighter
                ' than OR in SQL, so each address matches only contacts of the right type. Two
                ' recipients give: ContactsEmail = a AND type 'C' OR ContactsEmail = b AND type
                ' 'C'.
                If int = 1 Then
                    strPeopleFilterWhere = "WHERE ContactsEmail = " & TORSATRAObjects.TORSATRADataChecks.SQLStringInput(strEmail, True, False) & " " & "AND Contacts.ContactsType = 'C' "
                    strCompanyFilterWhere = "WHERE ContactsEmail = " & TORSATRAObjects.TORSATRADataChecks.SQLStringInput(strEmail, True, False) & " " & "AND Contacts.ContactsType = 'S' "
                Else
                    strPeopleFilterWhere = strPeopleFilterWhere & "OR ContactsEmail = " & TORSATRAObjects.TORSATRADataChecks.SQLStringInput(strEmail, True, False) & " AND Contacts.ContactsType = 'C' "
                    strCompanyFilterWhere = strCompanyFilterWhere & "OR ContactsEmail = " & TORSATRAObjects.TORSATRADataChecks.SQLStringInput(strEmail, True, False) & " AND Contacts.ContactsType = 'S' "
                End If

            Next

            ' Customer contacts ('C') join Customers and supplier contacts ('S') join Suppliers,
            ' both on ContactsID; UNION ALL takes column names from the first SELECT, so the
            ' supplier name also arrives as Company.
            strSQL = "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Customers.CustName + ')' AS Contact, Contacts.ContactsID, Contacts.ContactsType, " & _
                     "Customers.CustName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName, " & _
                     " Contacts.ContactsEmail AS Email " & _
                     "FROM Contacts " & _
                     "INNER JOIN Customers ON Contacts.ContactsID = Customers.CustID " & strPeopleFilterWhere & " " & _
                     "UNION ALL " & _
                     "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Suppliers.SuppName + ')' AS Contact, Contacts.ContactsID, Contacts.ContactsType, " & _
                     "Suppliers.SuppName, Contacts.ContactsFirstName, Contacts.ContactsLastName, " & _
                     " Contacts.ContactsEmail AS Email " & _
                     "FROM Contacts " & _
                     "INNER JOIN Suppliers ON Contacts.ContactsID = Suppliers.SuppID " & strCompanyFilterWhere & " "

            Dim dt As DataTable = TORSATRAObjects.BMSDBHelper.getDataTable(cn, strSQL, Nothing, 300)
            'Now we have a list of contactIDs

            If dt.Rows.Count = 0 Then
                If blnFromRecord = True Then
                    MessageBox.Show("No contact exists with this email address", "Progress Plus", MessageBoxButtons.OK, MessageBoxIcon.Question)
                    Me.Close()
                Else
                    If MessageBox.Show("No contact exists with this email address. Do you want to Send anyway?", "Progress Plus", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        blnSendNoContact = True
                    Else
                        blnSendEmail = False
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If

            ' Reached whenever matching continues, including the send-anyway path.
            blnSendEmail = True

            dt.TableName = "GridData"
            ' Added after the query, so Include holds no value in any row; btnEmail_Click treats
            ' that as unticked.
            dt.Columns.Add("Include", GetType(Boolean))
            Me.gridExEmail.SetDataBinding(dt, "GridData")
            ' Grid columns are built from the DataTable, so captions equal the column names that
            ' the loop below compares against.
            Me.gridExEmail.RetrieveStructure()

            With Me.gridExEmail.RootTable
                For Each gridCol As Janus.Windows.GridEX.GridEXColumn In Me.gridExEmail.RootTable.Columns
                    If gridCol.Caption = "Contact" Or gridCol.Caption = "Email" Or gridCol.Caption = "Include" Then
                        gridCol.AutoSize()
                    Else
                        gridCol.Visible = False
                    End If
                Next
                ' ContactsID and ContactsType stay hidden but are still read from cells in
                ' btnEmail_Click.
                .Columns("Include").ActAsSelector = True
                .Columns("Include").Position = 0
            End With
            Me.gridExEmail.FrozenColumns = 1

            ' Every counted recipient matched a single contact, so every returned row is ticked
            ' before the automatic save.
            If blnHasOne = True Then
                'only one so check it to be included
                Dim objRows() As Janus.Windows.GridEX.GridEXRow = Me.gridExEmail.GetRows()
                For intRows As Integer = 0 To objRows.Length - 1
                    objRows(intRows).Cells("Include").Value = True
                Next
            End If

            ' Both cases finish without user input and close; otherwise the form stays open for
            ' manual ticking.
            If blnSendNoContact = True Or blnHasOne = True Then
                btnEmail_Click(Nothing, Nothing)
                Me.Close()
            End If

        Catch Ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactSave_frm.ProgressContactSave_frm_Load" & vbCrLf & Ex.Message.ToString)
        Finally
            ' Runs even after an error or the early Exit Sub.
            cn.Close()
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closing through this button marks the email as not to be sent.
            blnSendEmail = False
            Me.Close()
        Catch Ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactSave_frm.btnClose_Click" & vbCrLf & Ex.Message.ToString)
        End Try

    End Sub

    Private Sub btnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmail.Click
        Dim strType As String = ""
        objMessage = New ProgressMessage
        Dim blnDone As Boolean = False

        Try
            ' With blnSendNoContact set, the handler does nothing at all; Load closes the form
            ' itself.
            If blnSendNoContact = False Then
                'This process saves one message, but allows attachment to multiple people 
                objMessage.MessageType = MessageType.Email

                objMessage.Message = olMailItem.Body
                objMessage.Subject = olMailItem.Subject
                objMessage.MessageFrom = strMyEmailAddress
                objMessage.MessageFromEmail = objMessage.MessageFrom
                objMessage.TimeSent = strDateSent
                objMessage.Folder = "Archive"
                objMessage.Contact = ""
                objMessage.MessageFormat = EmailMessageFormat.Plain
                objMessage.OutlookID = olMailItem.EntryID

                Dim objRows() As Janus.Windows.GridEX.GridEXRow = Me.gridExEmail.GetRows()
                For Each gridExEmailRow As Janus.Windows.GridEX.GridEXRow In objRows
                    ' An empty or null Include cell counts as unticked through NullToValue.
                    If TORSATRAObjects.TORSATRADataChecks.NullToValue(gridExEmailRow.Cells("Include").Value, False) = False Then Continue For

                    ' Rows for which CheckEmailUnique returns False for this contact, type and
                    ' Outlook EntryID are left out, so ticked rows can still add nothing.
                    If CheckEmailUnique(gridExEmailRow.Cells("ContactsID").Value, gridExEmailRow.Cells("ContactsType").Value, objMessage.OutlookID) = False Then Continue For
                    objMessage.Recipients.Add(New MessageRecipient(gridExEmailRow))
                    ' Anything other than 'C' is filed as Supplier; the query returns only 'C' and
                    ' 'S' rows.
                    If gridExEmailRow.Cells("ContactsType").Value = "C" Then
                        strType = "Customer"
                    Else
                        strType = "Supplier"
                    End If
                    objMessage.Associations.Add(New MessageAssociation(gridExEmailRow.Cells("ContactsID").Value, strType))
                    blnDone = True
                Next
                ' One Save covers all collected recipients and associations; if no row got
                ' through, including when none was ticked, the "already saved" notice shows
                ' instead.
                If blnDone = True Then
                    objMessage.Save(True)
                    MessageBox.Show("Email Saved to Progress", "Progress Plus", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Email Already Saved to Progress", "Progress Plus", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                blnDone = False
                Me.Close()
            End If
        Catch Ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactSave_frm.btnEmail_Click" & vbCrLf & Ex.Message.ToString)
        End Try
    End Sub


End Class
