''' <summary>
''' SetConnectionStrings: the settings Progress Admin writes, read at the add-in's start.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub NoServerGivesFalseAndLeavesTheConnectionStrings()
        ' A sentinel value shows whether the call touched the string.
        g_cnn_String = "before"
        WriteSettings("", "Progress", "SQL")
        ' An empty server name gives False, and the connection string is not rebuilt.
        Assert.False(SetConnectionStrings())
        Assert.Equal("before", g_cnn_String)
    End Sub

    <Fact>
    Public Sub AMissingDatabaseNameIsReported()
        WriteSettings("sqlhost", "Progress", "SQL")
        ' An empty security database name is reported with this notice, and the call returns
        ' False.
        TORSATRARegistryHelper.SetRegValue("dbSecurity", "")
        Dim blnResult As Boolean
        Using objDialogs As New Dialogs()
            blnResult = SetConnectionStrings()
            Assert.Equal({"Progress Database has not been selected in Progress Admin."}, objDialogs.Messages)
        End Using
        Assert.False(blnResult)
    End Sub

    <Fact>
    Public Sub SQLLoginAndTrustedSecurityBuildTheirStrings()
        ' A SQL login writes a "tcp:" source, the fixed SQL user and the stored password. The two
        ' strings differ only in their catalog.
        WriteSettings("sqlhost", "ProgressData", "SQL", "pw")
        TORSATRARegistryHelper.SetRegValue("dbSecurity", "ProgressSecurity")
        Assert.True(SetConnectionStrings())
        Assert.Equal("Data Source=tcp:sqlhost;Initial Catalog=ProgressData;User Id=" & SQLUser & ";Password=pw;Persist Security Info = True;", g_cnn_String)
        Assert.Equal("Data Source=tcp:sqlhost;Initial Catalog=ProgressSecurity;User Id=" & SQLUser & ";Password=pw;Persist Security Info = True;", g_cnnSec_String)

        ' Trusted security replaces the user and password with SSPI. The named-pipes library
        ' changes the source prefix to "np:".
        TORSATRARegistryHelper.SetRegValue("Security", "Trusted")
        TORSATRARegistryHelper.SetRegValue("dbLib", "NamedPipes")
        Assert.True(SetConnectionStrings())
        Assert.Equal("Data Source=np:sqlhost;Initial Catalog=ProgressData;Integrated Security=SSPI;", g_cnn_String)
        Assert.Equal("Data Source=np:sqlhost;Initial Catalog=ProgressSecurity;Integrated Security=SSPI;", g_cnnSec_String)
    End Sub

End Class
