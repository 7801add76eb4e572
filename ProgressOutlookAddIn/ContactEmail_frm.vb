''' <summary>
''' Gives an existing contact the e-mail address the Pick form hands in through Contact.
''' </summary>
Public Class ContactEmail_frm

#Region "Declarations"
    ''' <summary>
    ''' Load and btnSave_Click both read and write this contact, so it must be set before the form
    ''' is shown.
    ''' </summary>
    Private m_objContact As Contact
#End Region

#Region "Properties"
    Public Property Contact() As Contact
        Get
            Return m_objContact
        End Get
        Set(ByVal value As Contact)
            m_objContact = value
        End Set
    End Property
#End Region

    Private Sub ContactEmail_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is opened before the Try, so a failure to open is not caught by this
        ' handler's message box. The Finally below closes it whether or not the fill succeeds.
        Dim cnn As SqlConnection = GeneralStuff_bas.g_cnn.Open
        Try
            Dim strSQL As String

            txtEmailAddress.Text = Contact.Email
            ' Each contact is matched to the customer or supplier whose ID equals ContactsID, as
            ' chosen by type 'C' or 'S'. For example, first name Ann, last name Lee, type C,
            ' company Acme gives the Display "Ann Lee, (C - Acme)". The four extra columns are the
            ' ones btnSave_Click reads back by name, so renaming an alias here breaks the save.
            strSQL = "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Customers.CustName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Customers ON Contacts.ContactsID = Customers.CustID WHERE Contacts.ContactsType = 'C' UNION ALL " & _
                "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Suppliers.SuppName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Suppliers ON Contacts.ContactsID = Suppliers.SuppID WHERE Contacts.ContactsType = 'S' ORDER BY Display"
            With mcboContact
                ' As a drop-down list, the combo only allows a row from the table, and its Text
                ' stays empty until one is picked; btnSave_Click relies on that.
                .ComboStyle = Janus.Windows.GridEX.ComboStyle.DropDownList
                .DisplayMember = "Display"
                ' Runs without a transaction, with a 300-second command timeout.
                .DataSource = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
            End With
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ContactEmail_frm.ContactEmail_frm_Load" & vbCrLf & ex.Message.ToString)
        Finally
            cnn.Close()
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Empty text means no row was picked, so nothing is written to Contact.
            If mcboContact.Text = "" Then
                MessageBox.Show("No contact has been selected", "Progress Plus", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' CurrentRow is the table row behind the picked item, so the values copied below
                ' are the chosen contact's ID, type and names from the query.
                With mcboContact.DropDownList.CurrentRow
                    Contact.ID = CStr(.Cells("ContactsID").Value)
                    Contact.Type = CStr(.Cells("ContactsType").Value)
                    Contact.FirstName = CStr(.Cells("ContactsFirstName").Value)
                    Contact.LastName = CStr(.Cells("ContactsLastName").Value)
                End With
                ' Here Save is passed True, whereas Contact_frm, which makes a new contact, calls
                ' Save with no argument.
                Contact.Save(True)
                ' The form closes only after Save returns; if Save throws, the message is shown
                ' and the form stays open.
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ContactEmail_frm.btnSave_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ContactEmail_frm.btnClose_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

End Class
