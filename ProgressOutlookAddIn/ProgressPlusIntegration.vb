' Shows the sender address of the item selected in Outlook and hands the selected e-mail to
' ProgressContactPick_frm for filing. The address is refreshed through GetFromEmailAddress
' whenever Outlook raises ADXSelectionChange, and when Label1 is clicked. The button then passes
' the text box contents, which the user may have edited, together with the mail's own fields. Both
' paths read item 1 of the active explorer's selection.
Imports AddinExpress.OL
Imports System.Windows.Forms

Public Class ProgressPlusIntegration
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        txtEmail.Text = GetFromEmailAddress()
    End Sub

    ''' <summary>
    ''' Returns the sender address of the first selected item. It returns an empty string when there
    ''' is no explorer or no selection, or when the item has no readable SenderEmailAddress.
    ''' Reflection lets any item type that exposes that property work, not only MailItem. Other
    ''' errors are shown in a message box, and an empty string is returned.
    ''' </summary>
    Private Function GetFromEmailAddress() As String
        Dim strEmailAddress As String = ""

        Try
            Dim objSelectedItem As Object = Nothing
            Dim OutExp As Microsoft.Office.Interop.Outlook.Explorer

            OutExp = OutlookAppObj.ActiveExplorer
            Dim colSelected As Microsoft.Office.Interop.Outlook.Selection = Nothing
            Dim strType As String = ""
            Dim strFrom As String = ""
            If Not OutExp Is Nothing Then
                Try
                    colSelected = OutlookAppObj.ActiveExplorer.Selection
                    ' Selection is 1-based. An empty selection throws here, and the empty Catch
                    ' leaves objSelectedItem as Nothing.
                    objSelectedItem = colSelected.Item(1)
                Catch
                Finally
                    If Not colSelected Is Nothing Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(colSelected)
                    End If
                    ' The explorer and selection are released whether or not reading the item
                    ' succeeded; only the item itself is kept.
                    Runtime.InteropServices.Marshal.ReleaseComObject(OutExp)
                End Try
            End If
            If objSelectedItem Is Nothing Then
                strEmailAddress = ""
            Else
                Try
                    strFrom = objSelectedItem.GetType.InvokeMember("SenderEmailAddress", Reflection.BindingFlags.GetProperty, Nothing, objSelectedItem, Nothing).ToString
                Catch
                Finally
                    ' The item is released in Finally, so objSelectedItem must not be used after
                    ' this block.
                    Runtime.InteropServices.Marshal.ReleaseComObject(objSelectedItem)
                End Try
                Dim olNameSpace As Microsoft.Office.Interop.Outlook.NameSpace
                Dim sUser As String

                olNameSpace = OutlookAppObj.GetNamespace("MAPI")
                sUser = olNameSpace.CurrentUser.Address
                Runtime.InteropServices.Marshal.ReleaseComObject(olNameSpace)
                If InStr(UCase(sUser), "/CN=") > 0 Then
                    sUser = Mid(sUser, InStrRev(UCase(sUser), "/CN=") + 4)
                End If
                ' An Exchange-style address keeps only the text after its last /CN=, matched
                ' case-insensitively. For example, "/o=Org/ou=Grp/cn=Recipients/cn=user1" becomes
                ' "user1", while SMTP addresses pass through unchanged.
                If InStr(UCase(strFrom), "/CN=") > 0 Then
                    strFrom = Mid(strFrom, InStrRev(UCase(strFrom), "/CN=") + 4)
                End If

                strEmailAddress = strFrom
            End If

        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.AddinModule.GetFromEmailAddress" & vbCrLf & ex.Message.ToString)
        Finally
        End Try
        Return strEmailAddress
    End Function

    ''' <summary>
    ''' Files the selected e-mail through ProgressContactPick_frm, for the address in the box.
    ''' </summary>
    Private Sub btnUpdatePP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdatePP.Click
        Try
            ' This assignment fails when nothing is selected or the first item is not a MailItem,
            ' such as a meeting request, and the error ends in the message box below.
            Dim olMail As Microsoft.Office.Interop.Outlook.MailItem = OutlookAppObj.ActiveExplorer.Selection.Item(1)
            Dim objForm As New ProgressContactPick_frm
            ' The sender is taken from the text box rather than the item, so an address the user
            ' typed over the looked-up one is the one used.
            objForm.strFromEmail = txtEmail.Text
            objForm.strToEmail = olMail.To
            objForm.strSubject = olMail.Subject
            objForm.strBody = olMail.Body
            objForm.strDateReceived = olMail.ReceivedTime.ToString
            objForm.strOutlookID = olMail.EntryID
            objForm.blnReceivedEmail = True
            ' The dialog is modal, so the click handler waits here until the form closes.
            objForm.ShowDialog()
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressPlusIntegration.btnUpdatePP_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps txtEmail in step with Outlook's current selection.
    ''' </summary>
    Private Sub ProgressPlusIntegration_ADXSelectionChange() Handles Me.ADXSelectionChange
        Try
            txtEmail.Text = GetFromEmailAddress()
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.ProgressPlusIntegration.ProgressPlusIntegration_ADXSelectionChange" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub
End Class
