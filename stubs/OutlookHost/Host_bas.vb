' Example host: plays Outlook with Add-in Express for the add-in named in App.config. Creates the
' explorer window and Outlook's application, loads the add-in module and connects it.
Module Host_bas

    <STAThread()> _
    Sub Main()
        Try
            Application.EnableVisualStyles()
            Dim objExplorer As New Explorer_frm
            Dim objOutlookApp As New Microsoft.Office.Interop.Outlook.Application(ConfigurationManager.AppSettings("CurrentUserAddress"), objExplorer)
            objExplorer.OutlookApp = objOutlookApp
            Dim objModule As AddinExpress.MSO.ADXAddinModule = Activator.CreateInstance(Type.GetType(ConfigurationManager.AppSettings("AddinModule"), True))
            objModule.OnConnection(objOutlookApp)
            Application.Run(objExplorer)
        Catch ex As Exception
            MsgBox("Error In OutlookHost.Host_bas.Main" & vbCrLf & ex.Message.ToString)
        End Try
    End Sub

End Module
