Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in as Outlook runs it: the module's start, the pane, and e-mails sent and arriving,
''' offered to ProgressContactSave_frm.
''' </summary>
Public Class OutlookTests
    Implements IDisposable

    ''' <summary>
    ''' This form is passed to the Application, and the tests find the add-in's pane among its
    ''' controls.
    ''' </summary>
    Private m_objWindow As New Form

    Private Function StartAddIn() As Microsoft.Office.Interop.Outlook.Application
        Dim objApp As New Microsoft.Office.Interop.Outlook.Application("me@example.com", m_objWindow)
        ' OnConnection runs the module's start.
        Call New AddinModule().OnConnection(objApp)
        ' The window is shown afterwards, so the pane is visible when the tests click it.
        m_objWindow.Show()
        Return objApp
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is closed after every test, so no pane is carried over into the next test.
        m_objWindow.Close()
    End Sub

    Private Shared Function NewMail(ByVal ParamArray arrTo() As String) As MailItem
        ' The fixed subject and body are the values the pick-form test compares.
        Dim olMail As New MailItem With {.Subject = "Delivery", .Body = "Arriving Friday."}
        For Each strAddress As String In arrTo
            olMail.Recipients.Add(strAddress)
        Next
        Return olMail
    End Function

    <Fact>
    Public Sub StartReadsTheSettingsAndGivesThePaneTheApplication()
        WriteSettings(ServerName, "ProgressAtStart", "SQL")
        ' The string is cleared first, so the check below proves that start rebuilt it from the
        ' written settings.
        g_cnn_String = ""
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        Assert.Contains("Initial Catalog=ProgressAtStart;", g_cnn_String)
        ' The pane holds the very Application object that started the module.
        Assert.Same(objApp, m_objWindow.Controls.OfType(Of ProgressPlusIntegration).Single.OutlookAppObj)
    End Sub

    <Fact>
    Public Sub UpdatePPOpensThePickFormWithTheSelectedEmail()
        UseNewDatabase()
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        Dim olMail As MailItem = NewMail("me@example.com")
        Dim objPane As ProgressPlusIntegration = m_objWindow.Controls.OfType(Of ProgressPlusIntegration).Single
        Dim strFields As String = ""
        ' The first modal window that opens is answered OK. The second must be the pick form: its
        ' fields are captured and the form is then closed.
        Using objDialogs As New Dialogs(Dialogs.Answer(DialogResult.OK), Sub(objForm)
                                                                             Dim objPick As ProgressContactPick_frm = objForm
                                                                             strFields = String.Join("|", objPick.strFromEmail, objPick.strToEmail, objPick.strSubject, objPick.strBody, objPick.strOutlookID, objPick.blnReceivedEmail)
                                                                             objPick.Close()
                                                                         End Sub)
            objApp.ActiveExplorer.Select(olMail)
            objPane.txtEmail.Text = "ann.lee@acme.co.uk"
            objPane.btnUpdatePP.PerformClick()
        End Using
        ' The From address comes from the pane's text box and To from the mail's recipient. The
        ' received flag is True.
        Assert.Equal("ann.lee@acme.co.uk|me@example.com|Delivery|Arriving Friday.|" & olMail.EntryID & "|True", strFields)
    End Sub

    <Fact>
    Public Sub ASendWithOneMatchPerAddressIsSavedAtOnceAndGoes()
        UseNewDatabase()
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        Using objDialogs As New Dialogs()
            ' Each address matches exactly one contact, so Send returns True without any choice
            ' form, and only the saved notice appears.
            Assert.True(objApp.Send(NewMail("ann.lee@acme.co.uk", "BOB@steelsupplies.com")))
            Assert.Equal({"Email Saved to Progress"}, objDialogs.Messages)
        End Using
        Assert.Equal("me@example.com", Column(Rows("SELECT MessageFrom FROM Messages_Message"), "MessageFrom"))
        ' The address given in upper case is stored in lower case.
        Assert.Equal("ann.lee@acme.co.uk|bob@steelsupplies.com", Column(Rows("SELECT Email FROM Messages_Recipients ORDER BY Email"), "Email"))
        ' One association is written per matched contact, with its type spelled out as Customer or
        ' Supplier.
        Assert.Equal("ACME01 Customer|STEEL01 Supplier", Column(Rows("SELECT AssociationID + ' ' + AssociationType AS Link FROM Messages_Associations ORDER BY AssociationID"), "Link"))
    End Sub

    <Fact>
    Public Sub ASendWithNoMatchGoesOnlyIfTheUserSaysYes()
        UseNewDatabase()
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        ' The first send's no-contact prompt is answered Yes, so Send returns True. The second is
        ' answered No, which cancels the send.
        Using objDialogs As New Dialogs(Dialogs.Answer(DialogResult.Yes), Dialogs.Answer(DialogResult.No))
            Assert.True(objApp.Send(NewMail("stranger@nowhere.org")))
            Assert.False(objApp.Send(NewMail("stranger@nowhere.org")))
            Assert.Equal(Enumerable.Repeat("No contact exists with this email address. Do you want to Send anyway?", 2), objDialogs.Messages)
        End Using
        ' Sending anyway does not save the message.
        Assert.Equal(0, Rows("SELECT * FROM Messages_Message").Rows.Count)
    End Sub

    <Fact>
    Public Sub ASendWithSeveralMatchesSavesTheTickedRowsAndCloseStopsIt()
        UseNewDatabase()
        ' A second contact with the same address gives two matches, so the save form opens instead
        ' of saving at once.
        Execute("INSERT INTO Contacts (ContactsID, ContactsType, ContactsFirstName, ContactsLastName, ContactsEmail) VALUES ('BETA01', 'C', 'Ann', 'Lee', 'ann.lee@acme.co.uk')")
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        Dim intRows As Integer
        Using objDialogs As New Dialogs(Sub(objForm)
                                            Dim objSave As ProgressContactSave_frm = objForm
                                            intRows = objSave.gridExEmail.GetRows.Length
                                            ' Only the inserted contact's row is ticked in the
                                            ' Include column before the email button is pressed.
                                            objSave.gridExEmail.GetRows.Single(Function(objRow) objRow.Cells("ContactsID").Value = "BETA01").Cells("Include").Value = True
                                            objSave.btnEmail.PerformClick()
                                        End Sub, Dialogs.Answer(DialogResult.OK), Dialogs.Click("btnClose"))
            Assert.True(objApp.Send(NewMail("ann.lee@acme.co.uk")))
            Assert.False(objApp.Send(NewMail("ann.lee@acme.co.uk")))
            Assert.Equal({"ProgressContactSave_frm", "Email Saved to Progress", "ProgressContactSave_frm"}, objDialogs.Messages)
        End Using
        Assert.Equal(2, intRows)
        ' Only the ticked contact is associated.
        Assert.Equal("BETA01", Column(Rows("SELECT AssociationID FROM Messages_Associations"), "AssociationID"))
    End Sub

    <Fact>
    Public Sub ArrivingMailWithNoMatchOnlySaysNoContactExists()
        UseNewDatabase()
        Dim objApp As Microsoft.Office.Interop.Outlook.Application = StartAddIn()
        Using objDialogs As New Dialogs()
            ' Arriving mail with no match only shows a notice. There is no Yes/No choice, and
            ' nothing is saved.
            objApp.Deliver(NewMail("stranger@nowhere.org"))
            Assert.Equal({"No contact exists with this email address"}, objDialogs.Messages)
        End Using
        Assert.Equal(0, Rows("SELECT * FROM Messages_Message").Rows.Count)
    End Sub

End Class
