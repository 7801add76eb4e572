' Example host: plays Outlook's explorer window with Add-in Express. Lists the e-mails, selects
' one for the add-in's pane, sends a new e-mail and delivers an incoming one.
Public Class Explorer_frm

#Region "Declarations"
    Private m_objOutlookApp As Microsoft.Office.Interop.Outlook.Application
    Private m_colMails As New List(Of Microsoft.Office.Interop.Outlook.MailItem)
#End Region

#Region "Properties"
    Public Property OutlookApp() As Microsoft.Office.Interop.Outlook.Application
        Get
            Return m_objOutlookApp
        End Get
        Set(ByVal value As Microsoft.Office.Interop.Outlook.Application)
            m_objOutlookApp = value
        End Set
    End Property
#End Region

    Private Sub lstMail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMail.SelectedIndexChanged
        Try
            If lstMail.SelectedIndex >= 0 Then m_objOutlookApp.ActiveExplorer.Select(m_colMails(lstMail.SelectedIndex))
        Catch ex As Exception
            MsgBox("Error In OutlookHost.Explorer_frm.lstMail_SelectedIndexChanged" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            Dim objMail As Microsoft.Office.Interop.Outlook.MailItem = NewMail(txtTo.Text, txtSubject.Text, txtBody.Text)
            ' The send goes through the application's Send, and its result sets the status. In
            ' Outlook, a mail is sent with MailItem.Send, and an add-in stops it by setting Cancel
            ' in Application.ItemSend.
            If m_objOutlookApp.Send(objMail) Then
                AddMail(objMail)
                lblStatus.Text = "Sent."
            Else
                lblStatus.Text = "Sending stopped by the add-in."
            End If
        Catch ex As Exception
            MsgBox("Error In OutlookHost.Explorer_frm.btnSend_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub btnDeliver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeliver.Click
        Try
            Dim objMail As Microsoft.Office.Interop.Outlook.MailItem = NewMail(txtInTo.Text, txtInSubject.Text, txtInBody.Text)
            objMail.SenderEmailAddress = txtFrom.Text
            m_objOutlookApp.Deliver(objMail)
            AddMail(objMail)
            lblStatus.Text = "Delivered."
        Catch ex As Exception
            MsgBox("Error In OutlookHost.Explorer_frm.btnDeliver_Click" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A mail with one recipient for each address in strTo, separated by ";".
    ''' </summary>
    Private Function NewMail(ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String) As Microsoft.Office.Interop.Outlook.MailItem
        ' Outlook's MailItem cannot be created with New; Outlook makes one with
        ' Application.CreateItem.
        Dim objMail As New Microsoft.Office.Interop.Outlook.MailItem
        For Each strAddress As String In Split(strTo, ";")
            If strAddress.Trim <> "" Then objMail.Recipients.Add(strAddress.Trim)
        Next
        objMail.Subject = strSubject
        objMail.Body = strBody
        Return objMail
    End Function

    Private Sub AddMail(ByVal objMail As Microsoft.Office.Interop.Outlook.MailItem)
        m_colMails.Add(objMail)
        lstMail.Items.Add(objMail.SenderEmailAddress & " → " & objMail.To & ": " & objMail.Subject)
    End Sub

End Class
