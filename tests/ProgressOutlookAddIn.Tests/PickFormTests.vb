Imports Janus.Windows.GridEX.EditControls

''' <summary>
''' ProgressContactPick_frm, opened for an e-mail as the pane's Update PP button opens it.
''' </summary>
Public Class PickFormTests

    ''' <summary>
    ''' Sets every field the form reads, as an e-mail that was received.
    ''' </summary>
    Private Shared Function NewPickForm(ByVal strFromEmail As String) As ProgressContactPick_frm
        Return New ProgressContactPick_frm With {.strFromEmail = strFromEmail, .strToEmail = "me@example.com", .strSubject = "Order 1001",
            .strBody = "Please quote.", .strDateReceived = Now.ToString, .strOutlookID = "OUTLOOK-1", .blnReceivedEmail = True}
    End Function

    ''' <summary>
    ''' Returns the Display column of each row in the matches list, joined with "|", in list order.
    ''' </summary>
    Private Shared Function Listed(ByVal objForm As Form) As String
        Dim mcboMatches As MultiColumnCombo = CType(objForm, ProgressContactPick_frm).mcboContactMatches
        Return String.Join("|", mcboMatches.Items.Cast(Of DataRowView).Select(Function(objRow) CStr(objRow("Display"))))
    End Function

    ''' <summary>
    ''' Closes the form after reading it, so that ShowWith can return.
    ''' </summary>
    Private Shared Function ListedAndClosed(ByVal objForm As Form) As String
        ListedAndClosed = Listed(objForm)
        objForm.Close()
    End Function

    ''' <summary>
    ''' Picks the listed row with this display text, leaves the list as the user's click does, and
    ''' clicks Update.
    ''' </summary>
    Private Shared Function PickAndUpdate(ByVal strDisplay As String) As Action(Of Form)
        Return Sub(objForm)
                   Dim objPick As ProgressContactPick_frm = objForm
                   objPick.mcboContactMatches.SelectedIndex = objPick.mcboContactMatches.FindStringExact(strDisplay)
                   objPick.mcboContactMatches.Select()
                   objPick.btnUpdate.Select()
                   objPick.btnUpdate.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub UpdateSavesTheEmailOnceForThePickedContact()
        UseNewDatabase()
        ' A second contact under another company shares the address, so two rows are listed.
        Execute("INSERT INTO Contacts (ContactsID, ContactsType, ContactsFirstName, ContactsLastName, ContactsEmail) VALUES ('STEEL01', 'S', 'Ann', 'Lee', 'ann.lee@acme.co.uk')")
        Dim strListed As String = ""
        ' The From address differs in case from the stored one, yet both contacts are listed, so
        ' matching ignores case.
        Dim colShown As List(Of String) = ShowWith(NewPickForm("Ann.Lee@acme.co.uk"), Sub(objForm)
                                                                                        strListed = Listed(objForm)
                                                                                        PickAndUpdate("Ann Lee, (S - Steel Supplies Ltd)")(objForm)
                                                                                    End Sub)
        ' Each row reads first and last name, then the type letter and the company in brackets.
        Assert.Equal("Ann Lee, (C - Acme Ltd)|Ann Lee, (S - Steel Supplies Ltd)", strListed)
        Assert.Equal({"ProgressContactPick_frm", "Email Saved to Progress"}, colShown)
        ' The message row keeps the From address as typed, with its case, together with the picked
        ' contact's name and the Outlook ID.
        Assert.Equal({"Order 1001", "Please quote.", "Ann.Lee@acme.co.uk", "Ann Lee", "OUTLOOK-1"}, Rows("SELECT Subject, Message, MessageFrom, Contact, OutlookID FROM Messages_Message").Rows.Cast(Of DataRow).Single.ItemArray)
        ' The To address is recorded once, in the Archive folder.
        Assert.Equal({"me@example.com", "Archive"}, Rows("SELECT Email, Folder FROM Messages_Recipients").Rows.Cast(Of DataRow).Single.ItemArray)
        ' The association is the picked contact, with type S written as Supplier.
        Assert.Equal({"STEEL01", "Supplier"}, Rows("SELECT AssociationID, AssociationType FROM Messages_Associations").Rows.Cast(Of DataRow).Single.ItemArray)

        ' A second Update for the same e-mail reports that it is already saved and adds no
        ' association, although the From address now differs in case.
        colShown = ShowWith(NewPickForm("ann.lee@acme.co.uk"), PickAndUpdate("Ann Lee, (S - Steel Supplies Ltd)"))
        Assert.Equal({"ProgressContactPick_frm", "Email Already Saved to Progress"}, colShown)
        Assert.Equal(1, Rows("SELECT * FROM Messages_Associations").Rows.Count)
    End Sub

    <Fact>
    Public Sub UpdateWithNothingPickedSaysSoAndKeepsTheForm()
        UseNewDatabase()
        Dim colShown As List(Of String) = ShowWith(NewPickForm("ann.lee@acme.co.uk"), Sub(objForm)
                                                                                        ' Index -1 clears the choice. Update then warns and
                                                                                        ' leaves the form open, so the step closes the form
                                                                                        ' itself.
                                                                                        CType(objForm, ProgressContactPick_frm).mcboContactMatches.SelectedIndex = -1
                                                                                        CType(objForm, ProgressContactPick_frm).btnUpdate.PerformClick()
                                                                                        objForm.Close()
                                                                                    End Sub)
        Assert.Equal({"ProgressContactPick_frm", "No contact has been selected"}, colShown)
        Assert.Equal(0, Rows("SELECT * FROM Messages_Message").Rows.Count)
    End Sub

    <Fact>
    Public Sub NoMatchSaveListsTheDomainsCompaniesOrAllOfThem()
        UseNewDatabase()
        Dim strListed As String = ""
        ' An address with no matching contact opens Messagebox_frm first. Its catch-all button
        ' lists the companies of the address's domain, compared without regard to case.
        Dim colShown As List(Of String) = ShowWith(NewPickForm("someone@ACME.co.uk"), Dialogs.Click("btnCatchAll"), Sub(objForm) strListed = ListedAndClosed(objForm))
        Assert.Equal({"Messagebox_frm", "ProgressContactPick_frm"}, colShown)
        Assert.Equal("Acme Ltd (C)", strListed)

        ' A domain with no company gives a notice and then lists every customer and supplier,
        ' sorted by name.
        colShown = ShowWith(NewPickForm("someone@nowhere.org"), Dialogs.Click("btnCatchAll"), Dialogs.Answer(DialogResult.OK), Sub(objForm) strListed = ListedAndClosed(objForm))
        Assert.Equal({"Messagebox_frm", "No Matches for @nowhere.org. Showing all Customers and Suppliers.", "ProgressContactPick_frm"}, colShown)
        Assert.Equal("Acme Ltd (C)|Beta Engineering (C)|Pack Right Ltd (S)|Steel Supplies Ltd (S)", strListed)
    End Sub

    <Fact>
    Public Sub NoMatchEditGivesAnExistingContactTheAddress()
        UseNewDatabase()
        Dim strListed As String = ""
        ' Edit opens ContactEmail_frm. Saving it with an existing contact chosen writes the
        ' address to that contact, which the pick form then lists.
        Dim colShown As List(Of String) = ShowWith(NewPickForm("ann@acme.co.uk"), Dialogs.Click("btnEdit"),
            Sub(objForm)
                Dim objEdit As ContactEmail_frm = objForm
                objEdit.mcboContact.SelectedIndex = objEdit.mcboContact.FindStringExact("Ann Lee, (C - Acme Ltd)")
                objEdit.btnSave.PerformClick()
            End Sub,
            Sub(objForm) strListed = ListedAndClosed(objForm))
        Assert.Equal({"Messagebox_frm", "ContactEmail_frm", "ProgressContactPick_frm"}, colShown)
        Assert.Equal("Ann Lee, (C - Acme Ltd)", strListed)
        Assert.Equal("ann@acme.co.uk", Column(Rows("SELECT ContactsEmail FROM Contacts WHERE ContactsLastName = 'Lee'"), "ContactsEmail"))
    End Sub

    <Fact>
    Public Sub NoMatchNewCreatesAContactWithTheAddress()
        UseNewDatabase()
        Dim strListed As String = ""
        ' New opens Contact_frm. The contact saved there under the chosen company is then listed
        ' with the new address.
        Dim colShown As List(Of String) = ShowWith(NewPickForm("dee.fox@packright.com"), Dialogs.Click("btnNew"),
            Sub(objForm)
                Dim objNew As Contact_frm = objForm
                objNew.mcboCompany.SelectedIndex = objNew.mcboCompany.FindStringExact("Pack Right Ltd (S)")
                objNew.txtFirstName.Text = "Dee"
                objNew.txtLastName.Text = "Fox"
                objNew.btnSave.PerformClick()
            End Sub,
            Sub(objForm) strListed = ListedAndClosed(objForm))
        Assert.Equal({"Messagebox_frm", "Contact_frm", "ProgressContactPick_frm"}, colShown)
        Assert.Equal("Dee Fox, (S - Pack Right Ltd)", strListed)
    End Sub

    <Fact>
    Public Sub NoMatchCancelClosesTheForm()
        UseNewDatabase()
        ' Cancel on the box ends everything: the pick form never shows.
        Assert.Equal({"Messagebox_frm"}, ShowWith(NewPickForm("nobody@nowhere.org"), Dialogs.Click("btnCancel")))
    End Sub

    <Fact>
    Public Sub ShowAllFlipsBetweenAllCompaniesAndTheDomainsOnes()
        UseNewDatabase()
        Dim colListed As New List(Of String)
        ShowWith(NewPickForm("ann.lee@acme.co.uk"), Sub(objForm)
                                                       Dim objPick As ProgressContactPick_frm = objForm
                                                       ' The first click lists all companies, while the
                                                       ' company text box keeps the domain's company. The
                                                       ' second click returns to the domain's companies.
                                                       ClickOn(objPick.chkShowAll)
                                                       colListed.Add(objPick.chkShowAll.Checked & " " & Listed(objPick) & " " & objPick.txtCompany.Text)
                                                       ClickOn(objPick.chkShowAll)
                                                       colListed.Add(objPick.chkShowAll.Checked & " " & Listed(objPick) & " " & objPick.txtCompany.Text)
                                                       objPick.Close()
                                                   End Sub)
        Assert.Equal({"True Acme Ltd (C)|Beta Engineering (C)|Pack Right Ltd (S)|Steel Supplies Ltd (S) Acme Ltd", "False Acme Ltd (C) Acme Ltd"}, colListed)

        colListed.Clear()
        ' An address with no "@" takes the catch-all path with no notice about missing matches.
        ' Show All then lists every company.
        Dim colShown As List(Of String) = ShowWith(NewPickForm("ann.lee"), Dialogs.Click("btnCatchAll"), Sub(objForm)
                                                                                                     Dim objPick As ProgressContactPick_frm = objForm
                                                                                                     ClickOn(objPick.chkShowAll)
                                                                                                     colListed.Add(objPick.chkShowAll.Checked & " " & Listed(objPick))
                                                                                                     objPick.Close()
                                                                                                 End Sub)
        Assert.Equal({"Messagebox_frm", "ProgressContactPick_frm"}, colShown)
        Assert.Equal({"True Acme Ltd (C)|Beta Engineering (C)|Pack Right Ltd (S)|Steel Supplies Ltd (S)"}, colListed)
    End Sub

End Class
