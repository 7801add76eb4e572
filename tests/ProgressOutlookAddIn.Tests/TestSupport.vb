Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in in this process on a free port of 127.0.0.1, and points the
''' add-in's settings at a new Progress Plus database for each test that asks for one.
''' </summary>
Public Module TestSupport

    Public Const SQLUser As String = "progress"
    Public Const SQLPass As String = "pl#s"
    Private m_strServer As String

    Public Function ServerName() As String
        If m_strServer Is Nothing Then
            Dim objListener As New TcpListener(IPAddress.Loopback, 0)
            objListener.Start()
            Dim intPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
            objListener.Stop()
            Dim strFolder As String = Path.Combine(Path.GetTempPath, "ProgressTests" & intPort)
            Directory.CreateDirectory(strFolder)
            Dim objThread As New Thread(Sub() SqlServer.Program.Main({CStr(intPort), SQLUser, SQLPass, strFolder}))
            objThread.IsBackground = True
            objThread.Start()
            For intTry As Integer = 1 To 100
                Try
                    Using objClient As New TcpClient("127.0.0.1", intPort)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Thread.Sleep(100)
                End Try
            Next
            m_strServer = "127.0.0.1," & intPort
        End If
        Return m_strServer
    End Function

    ''' <summary>
    ''' Writes the settings Progress Admin keeps, for a new database, and reads them as the add-in
    ''' does at start.
    ''' </summary>
    Public Sub UseNewDatabase(Optional ByVal strPassword As String = SQLPass)
        WriteSettings(ServerName, "Progress" & Guid.NewGuid.ToString("N"), "SQL", strPassword)
        Assert.True(SetConnectionStrings())
    End Sub

    Public Sub WriteSettings(ByVal strServer As String, ByVal strDB As String, ByVal strSecurity As String, Optional ByVal strPassword As String = SQLPass)
        TORSATRARegistryHelper.SetRegValue("Server", strServer)
        TORSATRARegistryHelper.SetRegValue("dbOutlookData", strDB)
        TORSATRARegistryHelper.SetRegValue("dbSecurity", strDB)
        TORSATRARegistryHelper.SetRegValue("dbLib", "TCPIP")
        TORSATRARegistryHelper.SetRegValue("Security", strSecurity)
        TORSATRARegistryHelper.SetRegValue("SQLUser", SQLUser)
        TORSATRARegistryHelper.SetRegValue("SQLPass", strPassword)
    End Sub

    Public Function Rows(ByVal strSQL As String) As DataTable
        Dim objCon As SqlConnection = g_cnn.Open
        Try
            Return ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.getDataTable(objCon, strSQL, Nothing, 30)
        Finally
            objCon.Close()
        End Try
    End Function

    Public Sub Execute(ByVal strSQL As String)
        Dim objCon As SqlConnection = g_cnn.Open
        Try
            ProgressPlusCommon.TORSATRAObjects.BMSDBHelper.SQLExecute(objCon, strSQL, Nothing, 30)
        Finally
            objCon.Close()
        End Try
    End Sub

    ''' <summary>
    ''' One column of a table's rows, joined by "|".
    ''' </summary>
    Public Function Column(ByVal objData As DataTable, ByVal strColumn As String) As String
        Return String.Join("|", objData.Rows.Cast(Of DataRow).Select(Function(objRow) CStr(objRow(strColumn))))
    End Function

    ''' <summary>
    ''' Shows the form modally while the steps answer it and what it opens; returns what was shown.
    ''' </summary>
    Public Function ShowWith(ByVal objForm As Form, ByVal ParamArray arrSteps() As Action(Of Form)) As List(Of String)
        Using objDialogs As New Dialogs(arrSteps)
            objForm.ShowDialog()
            Return objDialogs.Messages
        End Using
    End Function

    ''' <summary>
    ''' A click as the user makes it, for controls without PerformClick.
    ''' </summary>
    Public Sub ClickOn(ByVal objControl As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objControl, {EventArgs.Empty})
    End Sub

End Module
