''' <summary>
''' The add-in module that Outlook loads through Add-in Express. At start it reads the connection
''' settings; its forms manager shows the ProgressPlusIntegration pane in the explorer; each e-mail
''' sent or arriving is offered for filing through ProgressContactSave_frm.
''' </summary>
Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    Private WithEvents m_objOutlookApp As Microsoft.Office.Interop.Outlook.Application

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.adxOlFormsManager.Initialize(Me)
    End Sub

    Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinStartupComplete
        Try
            m_objOutlookApp = HostApplication
            SetConnectionStrings()
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.AddinModule.AddinModule_AddinStartupComplete" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The send is cancelled when the Save form says the e-mail is not to go.
    ''' </summary>
    Private Sub m_objOutlookApp_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean) Handles m_objOutlookApp.ItemSend
        Try
            If TypeOf Item Is Microsoft.Office.Interop.Outlook.MailItem Then
                ShowSaveForm(Item, False, Now)
                If blnSendEmail = False Then Cancel = True
            End If
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.AddinModule.m_objOutlookApp_ItemSend" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub m_objOutlookApp_NewMailEx(ByVal EntryIDCollection As String) Handles m_objOutlookApp.NewMailEx
        Try
            For Each strEntryID As String In Split(EntryIDCollection, ",")
                Dim objItem As Object = m_objOutlookApp.Session.GetItemFromID(strEntryID)
                If TypeOf objItem Is Microsoft.Office.Interop.Outlook.MailItem Then
                    ShowSaveForm(objItem, True, objItem.ReceivedTime)
                End If
            Next
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.AddinModule.m_objOutlookApp_NewMailEx" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

    Private Sub ShowSaveForm(ByVal olMailItem As Microsoft.Office.Interop.Outlook.MailItem, ByVal blnFromRecord As Boolean, ByVal dteSent As Date)
        Dim objForm As New ProgressContactSave_frm(olMailItem, blnFromRecord)
        objForm.strMyEmailAddress = m_objOutlookApp.Session.CurrentUser.Address
        objForm.strDateSent = dteSent.ToString
        objForm.ShowDialog()
    End Sub

End Class
