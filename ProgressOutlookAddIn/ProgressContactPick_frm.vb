' Matches an email's sender address against customer and supplier contacts in the database, lets
' the user pick one, and files the email as a message associated with that customer or supplier.
' The caller fills the email properties (sender, recipient, subject, body, date received, item ID)
' before showing the form. Load queries contacts by the sender address; when none match, it offers
' to edit an existing contact, create a new one, pick a customer or supplier by email domain, or
' cancel. Every query yields the same six columns (Display, ContactsID, ContactsType, Company,
' ContactsFirstName, ContactsLastName), which are bound to the multi-column combo, and the
' selection handlers copy the current row into the type, company, ID and contact boxes. The Update
' button builds the message from those boxes and the stored email fields, saves it, then reads the
' saved flag in the shared module to report the outcome.
Imports ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks
Imports ProgressPlusCommon.TORSATRAObjects.BMSDBHelper
Imports System.Data.SqlClient
Imports ProgressPlusCommon

Public Class ProgressContactPick_frm

    ''' <summary>
    ''' Message being filed. The Validated and ValueChanged handlers replace it with a fresh
    ''' instance on each selection, and btnUpdate_Click fills and saves it, so it stays Nothing
    ''' until one of those handlers has run.
    ''' </summary>
    Private objMessage As ProgressMessage

#Region "Form Variables"
    Private m_strFromEmail As String
    Private m_strToEmail As String
    Private m_strSubject As String
    Private m_strBody As String
    Private m_strDateReceived As String
    Private m_blnReceivedEmail As Boolean
    Private m_strOutlookID As String
    ''' <summary>
    ''' Shared, so this ID and the type below hold one value across every instance of the form
    ''' rather than one per window.
    ''' </summary>
    Private Shared m_strID As String
    Private Shared m_strType As String
#End Region

#Region "Form Properties"
    Public Shared Property strID() As String
        Get
            Return m_strID
        End Get
        Set(ByVal value As String)
            m_strID = value
        End Set
    End Property
    Public Shared Property strType() As String
        Get
            Return m_strType
        End Get
        Set(ByVal value As String)
            m_strType = value
        End Set
    End Property
    Public Property strFromEmail() As String
        Get
            Return m_strFromEmail
        End Get
        Set(ByVal value As String)
            m_strFromEmail = value
        End Set
    End Property
    Public Property strToEmail() As String
        Get
            Return m_strToEmail
        End Get
        Set(ByVal value As String)
            m_strToEmail = value
        End Set
    End Property
    Public Property strSubject() As String
        Get
            Return m_strSubject
        End Get
        Set(ByVal value As String)
            m_strSubject = value
        End Set
    End Property
    Public Property strBody() As String
        Get
            Return m_strBody
        End Get
        Set(ByVal value As String)
            m_strBody = value
        End Set
    End Property
    Public Property strDateReceived() As String
        Get
            Return m_strDateReceived
        End Get
        Set(ByVal value As String)
            m_strDateReceived = value
        End Set
    End Property
    Public Property strOutlookID() As String
        Get
            Return m_strOutlookID
        End Get
        Set(ByVal value As String)
            m_strOutlookID = value
        End Set
    End Property
    Public Property blnReceivedEmail() As Boolean
        Get
            Return m_blnReceivedEmail
        End Get
        Set(ByVal value As Boolean)
            m_blnReceivedEmail = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' True only while Load is filling and binding the combo; mcboContactMatches_ValueChanged
    ''' copies row details only while this is set.
    ''' </summary>
    Private blnLoading As Boolean
    Public Sub New()

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.New" & vbCrLf & ex.Message.ToString)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try

            Me.Close()

        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.btnCancel_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub ProgressContactPick_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Opened before the Try so that the Finally can close it on every path, including
        ' exceptions and the early Me.Close calls, which do not leave the method.
        Dim cnn As SqlConnection = GeneralStuff_bas.g_cnn.Open
        Try
            Dim objData As DataTable
            Dim strSQL As String

            blnLoading = True
            txtEmailAddress.Text = strFromEmail
            strSQL = ""
            ' Two halves joined by UNION ALL: customer contacts are linked through ContactsID =
            ' CustID and restricted to type 'C', supplier contacts through ContactsID = SuppID and
            ' restricted to type 'S'. The address is passed through SQLStringInput before being
            ' placed in the text. Display reads like "First Last, (C - CompanyName)". The union
            ' takes its column names from the first half, so the second half's company column also
            ' arrives as Company.
            strSQL = "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Customers.CustName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Customers.CustName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Customers ON Contacts.ContactsID = Customers.CustID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'C' UNION ALL SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Suppliers.SuppName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Suppliers.SuppName, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Suppliers ON Contacts.ContactsID = Suppliers.SuppID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'S'"
            objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
            ' An empty result means the sender is unknown, and the custom message box returns the
            ' user's choice as one of the four button captions.
            If objData.Rows.Count = 0 Then
                Dim objResults As New ProgressPlusCommon.MessageboxResults
                Dim objMsg As New Messagebox_frm
                objMsg.strLabel = "No contact exists with this email address. Click 'Edit' to add the email address to an existing contact, click 'New' to create a new contact, click 'Save' to save to a Customer or Supplier or click 'Cancel' to exit?"
                objMsg.objMessageboxResults = objResults
                objMsg.ShowDialog()

                ' blnAnswer holds a caption string despite its prefix, so each branch compares it
                ' against a literal.
                If objResults.blnAnswer = "Edit" Then
                    objData = Nothing
                    ' The dialog is modal, so the contact query below runs only after the user has
                    ' finished editing and closed it.
                    Dim objForm As New ProgressOutlookAddIn.ContactEmail_frm
                    Dim objContact As New Contact
                    objContact.Email = strFromEmail
                    objForm.Contact = objContact
                    objForm.ShowDialog()

                    ' Same query as above, re-run so that an address saved in the dialog now
                    ' produces matches. If there are still none the form closes, but execution
                    ' carries on to the binding below with the empty table.
                    strSQL = "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Customers.CustName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Customers.CustName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Customers ON Contacts.ContactsID = Customers.CustID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'C' UNION ALL SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Suppliers.SuppName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Suppliers.SuppName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Suppliers ON Contacts.ContactsID = Suppliers.SuppID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'S' "
                    objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                    If objData.Rows.Count = 0 Then
                        Me.Close()
                    End If
                ElseIf objResults.blnAnswer = "New" Then
                    objData = Nothing
                    ' Same pattern as the Edit branch, but through the new-contact form,
                    ' pre-filled with the sender's address.
                    Dim objForm As New Contact_frm
                    Dim objContact As New Contact
                    objContact.Email = strFromEmail
                    objForm.Contact = objContact
                    objForm.ShowDialog()

                    strSQL = "SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Customers.CustName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Customers.CustName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Customers ON Contacts.ContactsID = Customers.CustID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'C' UNION ALL SELECT Contacts.ContactsFirstName + ' ' + Contacts.ContactsLastName + ', ' + '(' + Contacts.ContactsType + ' - ' + Suppliers.SuppName + ')' AS Display, Contacts.ContactsID, Contacts.ContactsType, Suppliers.SuppName AS Company, Contacts.ContactsFirstName, Contacts.ContactsLastName FROM Contacts INNER JOIN Suppliers ON Contacts.ContactsID = Suppliers.SuppID WHERE ContactsEmail = " & ProgressPlusCommon.TORSATRAObjects.TORSATRADataChecks.SQLStringInput(txtEmailAddress.Text, True, False) & " AND Contacts.ContactsType = 'S'"
                    objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                    If objData.Rows.Count = 0 Then
                        Me.Close()
                    End If
                ElseIf objResults.blnAnswer = "Save" Then
                    objData = Nothing
                    ' A domain match needs an at sign. Without one there is no domain to search,
                    ' so the full list is loaded instead.
                    If txtEmailAddress.Text.Contains("@") Then
                        strSQL = "SELECT Customers.CustName + ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers WHERE Customers.CustEmail Like '%" & Replace(Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")), "'", "''") & "' UNION All " & _
                        "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers WHERE Suppliers.SuppEmail Like '%" & Replace(Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")), "'", "''") & "' "
                        objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                        If objData.Rows.Count = 0 Then
                            ' No company shares the domain, so the user is told and the complete
                            ' list takes its place.
                            MessageBox.Show("No Matches for " & Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")) & ". Showing all Customers and Suppliers.", "Progress Plus", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            objData = Nothing
                            ' ORDER BY after the second SELECT sorts the whole union by Display,
                            ' so customers and suppliers are interleaved alphabetically, each
                            ' tagged " (C)" or " (S)".
                            strSQL = "SELECT Customers.CustName +  ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers UNION All " & _
                            "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers ORDER BY Display"
                            objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                            ' Checked records that the full list is showing, which
                            ' chkShowAll_Click relies on to decide which list to switch to next.
                            chkShowAll.Checked = True
                        End If
                    Else
                        objData = Nothing
                        strSQL = "SELECT Customers.CustName +  ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers UNION All " & _
                            "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers ORDER BY Display"
                        objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                        chkShowAll.Checked = True
                    End If
                ElseIf objResults.blnAnswer = "Cancel" Then
                    ' Close does not return from Load, so the binding below still runs on the
                    ' empty first result before the form goes away.
                    Me.Close()
                End If
            End If
            ' Named to match the data member passed to SetDataBinding below.
            objData.TableName = "Contacts"
            mcboContactMatches.DataSource = objData
            With mcboContactMatches
                .ComboStyle = Janus.Windows.GridEX.ComboStyle.DropDownList
                .SetDataBinding(objData, "Contacts")
                .DisplayMember = "Display"
                .ValueMember = "Display"
                .SelectInDataSource = True
                .DropDownList.AllowColumnDrag = False
                .DropDownList.ColumnAutoResize = False
                .DropDownList.ColumnHeaders = Janus.Windows.GridEX.InheritableBoolean.True
                .DropDownList.CellToolTip = Janus.Windows.GridEX.CellToolTip.Default
                .DataSource = objData
                ' RetrieveStructure builds the drop-down's columns from the bound table, so it
                ' must come before the Columns(...) lookups that follow; otherwise those names
                ' would not resolve.
                .DropDownList.RetrieveStructure()
            End With

            With mcboContactMatches.DropDownList
                ' Only Display and ContactsID are shown. The hidden columns stay in the row
                ' because the selection handlers read type, company and names from them.
                .Columns("Display").Width = 240
                .Columns("ContactsID").Visible = True
                .Columns("ContactsID").Width = 80
                .Columns("ContactsType").Visible = False
                .Columns("Company").Visible = False
                .Columns("ContactsFirstName").Visible = False
                .Columns("ContactsLastName").Visible = False
            End With
            blnLoading = False
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.ProgressContactPick_frm_Load" & vbCrLf & ex.Message.ToString)
        Finally
            cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen row into the read-only boxes that btnUpdate_Click later uses.
    ''' </summary>
    Private Sub mcboContactMatches_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcboContactMatches.Validated
        Try
            ' Any type other than "C", including "S", shows as Supplier. The text "Customer" or
            ' "Supplier", not the letter, is what gets passed on to the uniqueness check and the
            ' association.
            If mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsType").Value = "C" Then
                txtType.Text = "Customer"
            Else
                txtType.Text = "Supplier"
            End If
            txtCompany.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("Company").Value)
            txtID.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsID").Value)
            ' Trim removes the joining space when a part is empty. A domain row gives "CatchAll" +
            ' " " + "", which trims to "CatchAll".
            txtContact.Text = Trim(CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsFirstName").Value & " " & mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsLastName").Value))
            objMessage = New ProgressMessage
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.mcboContactMatches_Validated" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub mcboContactMatches_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mcboContactMatches.Validating
        Try
            ' Cancelling keeps focus on the combo when its text matches no row, so Validated does
            ' not run and the boxes keep the last valid selection.
            If Me.mcboContactMatches.NotInList Then e.Cancel = True


        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.mcboContactMatches_Validating" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' There are three outcomes: nothing selected, which only warns and leaves the form open; the
    ''' email already filed, which clears the shared saved flag and closes; or the message is built,
    ''' saved and the form closed.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            If mcboContactMatches.Text = "" Then
                MessageBox.Show("No contact has been selected", "Progress Plus", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

            ElseIf GeneralStuff_bas.CheckEmailUnique(txtID.Text, txtType.Text, strOutlookID) = False Then
                MessageBox.Show("Email Already Saved to Progress", "Progress Plus", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                GeneralStuff_bas.glb_EmailSaved = False
                Me.Close()
            Else

                objMessage.MessageType = MessageType.Email
                objMessage.Message = strBody
                objMessage.Subject = strSubject
                objMessage.MessageFrom = strFromEmail
                objMessage.MessageFromEmail = strFromEmail
                ' CDate throws if strDateReceived is not a parseable date, and the Catch reports
                ' the error and leaves the form open.
                objMessage.TimeSent = CDate(strDateReceived)
                objMessage.Folder = "Archive"
                objMessage.Contact = txtContact.Text
                ' The body is stored as plain text, whatever format the original email had.
                objMessage.MessageFormat = EmailMessageFormat.Plain
                objMessage.OutlookID = strOutlookID

                ' Only the single address in strToEmail is recorded as a recipient.
                objMessage.Recipients.Add(New MessageRecipient(strToEmail))
                objMessage.Associations.Add(New MessageAssociation(txtID.Text, txtType.Text))
                ' The chosen company ID and type are also published to the shared module before
                ' Save runs.
                GeneralStuff_bas.glb_CompanyID = txtID.Text
                GeneralStuff_bas.glb_CompanyType = txtType.Text
                objMessage.Save(False)
                ' Save takes its outcome from the shared module rather than a return value, so the
                ' confirmation appears only when that flag is True. The form closes either way.
                If GeneralStuff_bas.glb_EmailSaved = True Then
                    MessageBox.Show("Email Saved to Progress", "Progress Plus", _
                                     MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.btnUpdate_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub chkShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAll.Click
        Dim strSQL As String
        Dim objData As DataTable = Nothing


        ' Same pattern as Load: opened outside the Try and closed in the Finally on every path.
        Dim cnn As SqlConnection = GeneralStuff_bas.g_cnn.Open
        Try

            ' Unchecked means the domain list is showing, so this click switches to all customers
            ' and suppliers. Without an at sign there is no domain, so the full list stays.
            If chkShowAll.Checked = False Or Not txtEmailAddress.Text.Contains("@") Then

                ' Full list of every customer and supplier, built with the same columns as the
                ' domain query so that the binding code below serves both lists.
                strSQL = "SELECT Customers.CustName +  ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers UNION All " & _
                    "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers ORDER BY Display"
                objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                ' Set explicitly, so that the box shows the full-list state however the click left
                ' it.
                chkShowAll.Checked = True
            Else
                If txtEmailAddress.Text.Contains("@") Then
                    ' Same domain match as in Load: the text from the at sign onward, with quotes
                    ' doubled, is matched against the end of each customer and supplier email.
                    strSQL = "SELECT Customers.CustName + ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers WHERE Customers.CustEmail Like '%" & Replace(Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")), "'", "''") & "' UNION All " & _
                    "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers WHERE Suppliers.SuppEmail Like '%" & Replace(Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")), "'", "''") & "' "
                    objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                    ' Unchecked marks the domain list as the one showing, so the next click swaps
                    ' back to the full list.
                    chkShowAll.Checked = False


                    ' When the domain has no matches, the code falls back to the full list and
                    ' marks the box checked, just as Load does.
                    If objData.Rows.Count = 0 Then

                        MessageBox.Show("No Matches for " & Mid(txtEmailAddress.Text, InStr(txtEmailAddress.Text, "@")) & ". Showing all Customers and Suppliers.", "Progress Plus", _
                                           MessageBoxButtons.OK, MessageBoxIcon.Information)
                        objData = Nothing
                        strSQL = "SELECT Customers.CustName +  ' (C)' AS Display, Customers.CustID AS ContactsID, 'C' AS ContactsType, Customers.CustName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Customers UNION All " & _
                            "SELECT Suppliers.SuppName + ' (S)' AS Display, Suppliers.SuppID AS ContactsID, 'S' AS ContactsType, Suppliers.SuppName AS Company, 'CatchAll' AS ContactsFirstName, '' AS ContactsLastName FROM Suppliers ORDER BY Display"
                        objData = ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(cnn, strSQL, Nothing, 300)
                        chkShowAll.Checked = True
                    End If
                End If
            End If

            ' Rebinding mirrors Load step for step. The table name has to match the data member,
            ' and RetrieveStructure has to run before the column settings.
            objData.TableName = "Contacts"
            With mcboContactMatches
                .ComboStyle = Janus.Windows.GridEX.ComboStyle.DropDownList
                .SetDataBinding(objData, "Contacts")
                .DisplayMember = "Display"
                .ValueMember = "Display"
                .SelectInDataSource = True
                .DropDownList.AllowColumnDrag = False
                .DropDownList.ColumnAutoResize = False
                .DropDownList.ColumnHeaders = Janus.Windows.GridEX.InheritableBoolean.True
                .DropDownList.CellToolTip = Janus.Windows.GridEX.CellToolTip.Default
                .DataSource = objData
                .DropDownList.RetrieveStructure()
            End With

            With mcboContactMatches.DropDownList
                .Columns("Display").Width = 240
                .Columns("ContactsID").Visible = True
                .Columns("ContactsID").Width = 80
                .Columns("ContactsType").Visible = False
                .Columns("Company").Visible = False
                .Columns("ContactsFirstName").Visible = False
                .Columns("ContactsLastName").Visible = False
            End With

            ' Rebinding does not go through Validated, so the boxes are refreshed here from the
            ' row the new list makes current. Otherwise they would still describe the previous
            ' list's selection.
            If mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsType").Value = "C" Then
                txtType.Text = "Customer"
            Else
                txtType.Text = "Supplier"
            End If
            txtCompany.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("Company").Value)
            txtID.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsID").Value)
            txtContact.Text = Trim(CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsFirstName").Value & " " & mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsLastName").Value))


        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.chkShowAll_CheckedChanged" & vbCrLf & ex.Message.ToString)
        Finally
            cnn.Close()
        End Try

    End Sub

    Private Sub mcboContactMatches_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcboContactMatches.ValueChanged
        Try

            ' Rows are copied only while Load is binding. Once loading ends, user selections reach
            ' the boxes through Validated instead.
            If Not blnLoading Then Exit Sub

            If mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsType").Value = "C" Then
                txtType.Text = "Customer"
            Else
                txtType.Text = "Supplier"
            End If
            txtCompany.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("Company").Value)
            txtID.Text = CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsID").Value)
            txtContact.Text = Trim(CStr(mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsFirstName").Value & " " & mcboContactMatches.DropDownList.CurrentRow.Cells("ContactsLastName").Value))
            ' A fresh message per selection means btnUpdate_Click always starts from an empty
            ' recipient and association list.
            objMessage = New ProgressMessage
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressContactPick_frm.mcboContactMatches_ValueChanged" & vbCrLf & ex.Message.ToString)
        End Try

    End Sub
End Class
