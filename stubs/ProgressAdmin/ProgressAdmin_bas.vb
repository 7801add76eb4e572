' Stand-in for Progress Admin: writes the per-user connection settings that the add-in's
' SetConnectionStrings reads from HKCU\SOFTWARE\Solbeno Calvavex Solutions Ltd\ProgressPlus.
' Usage: ProgressAdmin <Server> <Database> <SQLUser> <SQLPass>
Module ProgressAdmin_bas

    Sub Main(ByVal strArgs() As String)
        Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\Solbeno Calvavex Solutions Ltd\ProgressPlus")
        objKey.SetValue("Server", strArgs(0))
        objKey.SetValue("dbOutlookData", strArgs(1))
        objKey.SetValue("dbSecurity", strArgs(1))
        objKey.SetValue("dbLib", "TCPIP")
        objKey.SetValue("Security", "SQL")
        objKey.SetValue("SQLUser", strArgs(2))
        objKey.SetValue("SQLPass", strArgs(3))
        Console.WriteLine("Wrote " & objKey.Name & ": Server=" & strArgs(0) & ", dbOutlookData=dbSecurity=" & strArgs(1) & ", dbLib=TCPIP, Security=SQL, SQLUser=" & strArgs(2))
        objKey.Close()
    End Sub

End Module
