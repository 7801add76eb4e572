''' <summary>
''' Creates a contact for the customer or supplier picked, with the e-mail address the Pick form
''' hands in through Contact.
''' </summary>
Public Class Contact_frm

#Region "Declarations"
    ''' <summary>
    ''' Load reads this contact's Email, and btnSave_Click fills in its other fields, so it must be
    ''' set before the form is shown.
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

    Private Sub Contact_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is opened outside the Try, so an error here skips the message box; once
        ' it is open, Finally closes it.
        Dim cnn As SqlConnection = GeneralStuff_bas.g_cnn.Open
        Try
            Dim strSQL As String

            txtEmailAddress.Text = Contact.Email
            ' Customers and suppliers are listed together, each tagged by type. For example, a
            ' customer Acme shows as "Acme (C)" with ContactsID set to its CustID and ContactsType
            ' 'C'. So the contact saved below takes the company's ID, the same ID that
            ' ContactEmail_frm joins on.
            strSQL = "SELECT Customers.CustName + ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType FROM Customers UNION ALL " & _
                "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType FROM Suppliers ORDER BY Display"
            With mcboCompany
                .ComboStyle = Janus.Windows.GridEX.ComboStyle.DropDownList
                .DisplayMember = "Display"
                .DataSource = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
            End With
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.Contact_frm.Contact_frm_Load" & vbCrLf & ex.Message.ToString)
        Finally
            cnn.Close()
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Empty text means no company row was picked.
            If mcboCompany.Text = "" Then
                MessageBox.Show("No company has been selected", "Progress Plus", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' ID and type come from the chosen company row. The names are taken from the text
                ' boxes as typed and are not checked, so either can be empty.
                Contact.ID = CStr(mcboCompany.DropDownList.CurrentRow.Cells("ContactsID").Value)
                Contact.Type = CStr(mcboCompany.DropDownList.CurrentRow.Cells("ContactsType").Value)
                Contact.FirstName = txtFirstName.Text
                Contact.LastName = txtLastName.Text
                ' Save is called with no argument here, while ContactEmail_frm passes True. The
                ' form closes only if Save does not throw.
                Contact.Save()
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.Contact_frm.btnSave_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.Contact_frm.btnClose_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

End Class
