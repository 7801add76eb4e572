' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): the application, its
' explorer window and selection, the MAPI namespace, mail items and recipients. The host program
' drives it: Send, Deliver and Explorer.Select play what Outlook does for the user.

''' <summary>
''' The running Outlook. ItemSend is raised before a mail goes (Cancel stops it) and NewMailEx when
''' mail arrives, with the new items' EntryIDs joined by commas.
''' </summary>
Public Class Application
    Private m_objExplorer As Explorer
    Private m_objSession As [NameSpace]

    Public Event ItemSend(ByVal Item As Object, ByRef Cancel As Boolean)
    Public Event NewMailEx(ByVal EntryIDCollection As String)

    Public Sub New(ByVal strCurrentUser As String, ByVal objWindow As Control)
        m_objExplorer = New Explorer(objWindow)
        m_objSession = New [NameSpace](strCurrentUser)
    End Sub

    Public Function ActiveExplorer() As Explorer
        Return m_objExplorer
    End Function

    Public Function GetNamespace(ByVal strType As String) As [NameSpace]
        Return m_objSession
    End Function

    Public ReadOnly Property Session As [NameSpace]
        Get
            Return m_objSession
        End Get
    End Property

    ''' <summary>
    ''' Raises ItemSend; True when the mail went, False when a handler cancelled it.
    ''' </summary>
    Public Function Send(ByVal objMail As MailItem) As Boolean
        Dim blnCancel As Boolean = False
        objMail.SenderEmailAddress = m_objSession.CurrentUser.Address
        RaiseEvent ItemSend(objMail, blnCancel)
        If Not blnCancel Then m_objSession.m_colItems(objMail.EntryID) = objMail
        Return Not blnCancel
    End Function

    Public Sub Deliver(ByVal objMail As MailItem)
        objMail.ReceivedTime = Now
        m_objSession.m_colItems(objMail.EntryID) = objMail
        RaiseEvent NewMailEx(objMail.EntryID)
    End Sub
End Class

Public Class Explorer
    Private m_objWindow As Control
    Private m_objSelection As New Selection

    Public Event SelectionChange()

    Public Sub New(ByVal objWindow As Control)
        m_objWindow = objWindow
    End Sub

    ''' <summary>
    ''' The explorer's window, where add-in panes are docked.
    ''' </summary>
    Public ReadOnly Property Window As Control
        Get
            Return m_objWindow
        End Get
    End Property

    Public ReadOnly Property Selection As Selection
        Get
            Return m_objSelection
        End Get
    End Property

    Public Sub [Select](ByVal objItem As Object)
        m_objSelection.m_colItems.Clear()
        If objItem IsNot Nothing Then m_objSelection.m_colItems.Add(objItem)
        RaiseEvent SelectionChange()
    End Sub
End Class

Public Class Selection
    Friend m_colItems As New List(Of Object)

    ''' <summary>
    ''' 1-based, as in Outlook; out of range throws.
    ''' </summary>
    Public Function Item(ByVal intIndex As Integer) As Object
        Return m_colItems(intIndex - 1)
    End Function
End Class

Public Class [NameSpace]
    Private m_objCurrentUser As Recipient
    Friend m_colItems As New Dictionary(Of String, Object)

    Public Sub New(ByVal strCurrentUser As String)
        m_objCurrentUser = New Recipient(strCurrentUser)
    End Sub

    Public ReadOnly Property CurrentUser As Recipient
        Get
            Return m_objCurrentUser
        End Get
    End Property

    Public Function GetItemFromID(ByVal strEntryID As String) As Object
        Return m_colItems(strEntryID)
    End Function
End Class

Public Class Recipient
    Public Property Address As String

    Public Sub New(ByVal strAddress As String)
        Address = strAddress
    End Sub
End Class

Public Class Recipients
    Private m_colItems As New List(Of Recipient)

    Public ReadOnly Property Count As Integer
        Get
            Return m_colItems.Count
        End Get
    End Property

    Public Function Item(ByVal intIndex As Integer) As Recipient
        Return m_colItems(intIndex - 1)
    End Function

    Public Function Add(ByVal strAddress As String) As Recipient
        Dim objRecipient As New Recipient(strAddress)
        m_colItems.Add(objRecipient)
        Return objRecipient
    End Function
End Class

Public Class MailItem
    Public Property EntryID As String = Guid.NewGuid.ToString("N")
    Public Property Subject As String = ""
    Public Property Body As String = ""
    Public Property SenderEmailAddress As String = ""
    Public Property ReceivedTime As Date = Now
    Public ReadOnly Property Recipients As New Recipients

    ''' <summary>
    ''' The recipients' addresses joined by "; ".
    ''' </summary>
    Public ReadOnly Property [To] As String
        Get
            Dim colAddresses As New List(Of String)
            For intIndex As Integer = 1 To Recipients.Count
                colAddresses.Add(Recipients.Item(intIndex).Address)
            Next
            Return String.Join("; ", colAddresses)
        End Get
    End Property
End Class
