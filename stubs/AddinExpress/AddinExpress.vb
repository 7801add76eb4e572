' Stand-in for Add-in Express: the add-in module the host loads, and the Outlook forms manager that
' docks the add-in's panes in the explorer window, hands them the application and tells them when
' the selection changes.
Namespace MSO

    Public Class ADXAddinModule
        Inherits Component

        Private m_objHostApplication As Object

        Public Event AddinStartupComplete As EventHandler

        Public ReadOnly Property HostApplication As Object
            Get
                Return m_objHostApplication
            End Get
        End Property

        ''' <summary>
        ''' Called by the host once it has loaded the module.
        ''' </summary>
        Public Sub OnConnection(ByVal objApplication As Object)
            m_objHostApplication = objApplication
            RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace OL

    Public Class ADXOlForm
        Inherits Form

        Public Event ADXSelectionChange()

        Public Property OutlookAppObj As Object

        Friend Sub OnSelectionChange()
            RaiseEvent ADXSelectionChange()
        End Sub
    End Class

    Public Class ADXOlFormsCollectionItem
        Inherits Component

        Public Property FormClassName As String

        Public Sub New(ByVal objContainer As IContainer)
            objContainer.Add(Me)
        End Sub
    End Class

    Public Class ADXOlFormsManager
        Inherits Component

        Private m_objModule As MSO.ADXAddinModule

        Public ReadOnly Property Items As New List(Of ADXOlFormsCollectionItem)

        Public Sub New(ByVal objContainer As IContainer)
            objContainer.Add(Me)
        End Sub

        Public Sub Initialize(ByVal objModule As MSO.ADXAddinModule)
            m_objModule = objModule
            AddHandler objModule.AddinStartupComplete, AddressOf Module_AddinStartupComplete
        End Sub

        ''' <summary>
        ''' Creates each item's form from the module's assembly and docks it at the foot of the
        ''' active explorer's window.
        ''' </summary>
        Private Sub Module_AddinStartupComplete(ByVal sender As Object, ByVal e As EventArgs)
            Dim objApp As Microsoft.Office.Interop.Outlook.Application = m_objModule.HostApplication
            Dim objExplorer As Microsoft.Office.Interop.Outlook.Explorer = objApp.ActiveExplorer
            For Each objItem As ADXOlFormsCollectionItem In Items
                Dim objForm As ADXOlForm = m_objModule.GetType.Assembly.CreateInstance(objItem.FormClassName)
                objForm.OutlookAppObj = objApp
                objForm.TopLevel = False
                objForm.FormBorderStyle = FormBorderStyle.None
                objForm.Dock = DockStyle.Bottom
                objExplorer.Window.Controls.Add(objForm)
                AddHandler objExplorer.SelectionChange, AddressOf objForm.OnSelectionChange
                objForm.Show()
            Next
        End Sub
    End Class

End Namespace
