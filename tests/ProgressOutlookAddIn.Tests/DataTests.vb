''' <summary>
''' What the forms' jobs rest on: contacts, message numbers, the message's transaction, and how
''' database errors reach the caller.
''' </summary>
Public Class DataTests

    <Fact>
    Public Sub ContactSaveInsertsThenUpdatesTheSameRow()
        UseNewDatabase()
        Dim objContact As New Contact With {.ID = "BETA01", .Type = "C", .FirstName = "Eve", .LastName = "Ng", .Email = "eve@beta-eng.com"}
        ' The first Save inserts the contact.
        objContact.Save()
        objContact.TelNo = "0161 555 0101"
        ' A second Save on the same object updates the row instead of adding one, as the count of
        ' one below shows.
        objContact.Save()
        Dim objData As DataTable = Rows("SELECT ContactsEmail, ContactsTelNo, AddressName FROM Contacts WHERE ContactsID = 'BETA01'")
        Assert.Equal(1, objData.Rows.Count)
        ' The address name was never set, yet the saved row holds "Default".
        Assert.Equal({"eve@beta-eng.com", "0161 555 0101", "Default"}, objData.Rows(0).ItemArray)

        ' This contact has no first name. Saving it twice still leaves exactly one row with its
        ' last name, so a missing first name does not make the second Save insert again.
        Dim objNoFirstName As New Contact With {.ID = "BETA01", .Type = "C", .LastName = "Accounts"}
        objNoFirstName.Save()
        objNoFirstName.Save()
        Assert.Equal(1, Rows("SELECT * FROM Contacts WHERE ContactsLastName = 'Accounts'").Rows.Count)
    End Sub

    <Fact>
    Public Sub NextNumbersCountUpPerDocumentInsideTheTransaction()
        UseNewDatabase()
        ' Open gives an open SqlConnection, or Nothing when it fails, as the wrong-login test
        ' shows.
        Dim objCon As SqlConnection = g_cnn.Open
        Dim sqlTrans As SqlTransaction = objCon.BeginTransaction
        ' Each document name has its own counter: Messages gives 1, then 2, while Invoices still
        ' starts at 1.
        Assert.Equal(1L, GetNextNumber("Messages", objCon, sqlTrans))
        Assert.Equal(2L, GetNextNumber("Messages", objCon, sqlTrans))
        Assert.Equal(1L, GetNextNumber("Invoices", objCon, sqlTrans))
        ' Rolling back undoes the increments. Afterwards Messages starts at 1 again, now with
        ' Nothing as the transaction so the call runs outside one.
        sqlTrans.Rollback()
        Assert.Equal(1L, GetNextNumber("Messages", objCon, Nothing))
        objCon.Close()
    End Sub

    <Fact>
    Public Sub AFailedMessageSaveIsRolledBackAndShown()
        UseNewDatabase()
        Dim objMessage As New ProgressMessage With {.Subject = "Order", .OutlookID = "X1"}
        objMessage.Recipients.Add(New MessageRecipient("ann.lee@acme.co.uk"))
        ' The flag is set True first so that the check below proves a failed Save clears it.
        glb_EmailSaved = True
        Using objDialogs As New Dialogs()
            objMessage.Save(False)
            ' The failure is not thrown. It is shown as exactly one message box whose text starts
            ' with the method's qualified name.
            Assert.StartsWith("Error In ProgressPlus.ProgressMessage.Save", objDialogs.Messages.Single)
        End Using
        Assert.False(glb_EmailSaved)
        ' Neither the message nor its recipients keep a row, so both are written in one
        ' transaction that is rolled back together.
        Assert.Equal(0, Rows("SELECT MessageID FROM Messages_Message UNION ALL SELECT MessageID FROM Messages_Recipients").Rows.Count)
    End Sub

    <Fact>
    Public Sub AWrongLoginIsShownAndGivesNoConnection()
        UseNewDatabase("wrong")
        Using objDialogs As New Dialogs()
            ' A failed login does not throw. Open shows the error in a box and returns Nothing.
            Assert.Null(g_cnn.Open)
            Assert.StartsWith("Error In MC3190_WM65.DataConnection.Open" & vbCrLf & "Login failed", objDialogs.Messages.Single)
        End Using
    End Sub

    <Fact>
    Public Sub ABadStatementThrowsSqlExceptionAndTheConnectionGoesOn()
        UseNewDatabase()
        Dim objCon As SqlConnection = g_cnn.Open
        ' SQLExecute does not catch or show a SqlException; it reaches the caller.
        Assert.Throws(Of SqlException)(Function() ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.SQLExecute(objCon, "UPDATE NoSuchTable SET x = 1", Nothing, 30))
        ' The same connection still answers a query after the failed statement, so the error does
        ' not close it.
        Assert.Equal("Acme Ltd", ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getRowValue(objCon, "SELECT CustName FROM Customers WHERE CustID = 'ACME01'", 30))
        objCon.Close()
    End Sub

End Class
