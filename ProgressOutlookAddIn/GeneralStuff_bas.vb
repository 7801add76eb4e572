' Builds the SQL Server connection strings from per-user registry settings and holds them, with
' other shared add-in state, in module-level globals. SetConnectionStrings must run before any
' DataConnection.Open, because Open reads g_cnn_String rather than the instance's own properties.
' Callers open a connection through g_cnn, run work such as CheckEmailUnique or GetNextNumber on
' it, and close it afterwards. TORSATRARegistryHelper reads and writes the ProgressPlus key under
' HKEY_CURRENT_USER\SOFTWARE, which supplies the server, database, network library and login
' values.
Imports System.Data
Imports System.Data.SqlClient
Imports ProgressPlusCommon.TORSATRAObjects

Module GeneralStuff_bas
    ''' <summary>
    ''' Stays Nothing until SetConnectionStrings runs, and is replaced with a new instance on each
    ''' call.
    ''' </summary>
    Public g_cnn As DataConnection = Nothing
    ''' <summary>
    ''' Main data connection string; stays Nothing until SetConnectionStrings succeeds, and is left
    ''' unchanged when that call returns False.
    ''' </summary>
    Public g_cnn_String As String
    ''' <summary>
    ''' Uses the same server, library and login as g_cnn_String, but points at the database named by
    ''' the dbSecurity registry value.
    ''' </summary>
    Public g_cnnSec_String As String

    Public Class DataConnection
        Private m_ServerName As String
        Private m_DatabaseName As String
        Private m_Trusted As Boolean
        Private m_UserID As String
        Private m_Password As String

        Public Property ServerName() As String
            Get
                Return m_ServerName
            End Get
            Set(ByVal Value As String)
                m_ServerName = Value
            End Set
        End Property

        Public Property DatabaseName() As String
            Get
                Return m_DatabaseName
            End Get
            Set(ByVal Value As String)
                m_DatabaseName = Value
            End Set
        End Property

        Public Property Trusted() As Boolean
            Get
                Return m_Trusted
            End Get
            Set(ByVal Value As Boolean)
                m_Trusted = Value
            End Set
        End Property

        Public Property UserID() As String
            Get
                Return m_UserID
            End Get
            Set(ByVal Value As String)
                m_UserID = Value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
            End Set
        End Property


        ''' <summary>
        ''' These are defaults only; Open never reads ServerName, DatabaseName, Trusted, UserID or
        ''' Password, so setting them does not change the connection.
        ''' </summary>
        Public Sub New()
            Me.ServerName = "BMSSQLSERVER"
            Me.DatabaseName = "DotNetData"
            Me.Trusted = False
            Me.UserID = ""
            Me.Password = ""
        End Sub

        ''' <summary>
        ''' Returns an opened connection built from g_cnn_String. If opening fails, including when
        ''' the string is still unset, it shows a message box and returns Nothing, so callers must
        ''' check for Nothing. The caller owns the returned connection and must close it.
        ''' </summary>
        Public Function Open() As System.Data.SqlClient.SqlConnection
            Dim tmpCon As System.Data.SqlClient.SqlConnection = Nothing
            Dim objRetCon As System.Data.SqlClient.SqlConnection = New System.Data.SqlClient.SqlConnection
            Try
                objRetCon.ConnectionString = g_cnn_String
                objRetCon.Open()
                ' The connection is assigned only after Open succeeds, which is what makes the
                ' failure result Nothing.
                tmpCon = objRetCon
            Catch ex As Exception
                MsgBox("Error In MC3190_WM65.DataConnection.Open" & vbCrLf & ex.Message.ToString)
            End Try
            Return tmpCon
        End Function

        ''' <summary>
        ''' Closes and disposes the given connection. If either step throws, for example when
        ''' OpenConnection is Nothing, it shows a message box and returns False.
        ''' </summary>
        Public Function Close(ByVal OpenConnection As System.Data.SqlClient.SqlConnection) As Boolean
            Dim blnSuccess As Boolean = False
            Try
                blnSuccess = False

                OpenConnection.Close()
                OpenConnection.Dispose()
                blnSuccess = True
            Catch ex As Exception
                MsgBox("Error In MC3190_WM65.DataConnection.Close" & vbCrLf & ex.Message.ToString)
            End Try

            Return blnSuccess
        End Function

    End Class


    ''' <summary>
    ''' Reads the registry, stores both connection strings in the globals and returns True. An empty
    ''' Server value returns False with no message. A missing dbOutlookData or dbSecurity value
    ''' shows a message and returns False. In both cases the globals keep their previous values.
    ''' Registry errors propagate to the caller.
    ''' </summary>
    Public Function SetConnectionStrings() As Boolean
        Dim blnSuccess As Boolean = False
        g_cnn = New DataConnection

        Try
            Dim strConnection As String = ""
            Dim strConnectionSec As String = ""
            Dim strServer As String
            Dim strServerLib As String
            Dim strDB As String
            Dim strDBSec As String
            strServer = TORSATRARegistryHelper.GetRegValue("Server", "")
            If strServer = "" Then
                GoTo ExitFunction
            Else
                strDB = TORSATRARegistryHelper.GetRegValue("dbOutlookData")
                strDBSec = TORSATRARegistryHelper.GetRegValue("dbSecurity")
                If strDB = "" Or strDBSec = "" Then
                    System.Windows.Forms.MessageBox.Show("Progress Database has not been selected in Progress Admin.")
                    GoTo ExitFunction
                Else
                    ' dbLib defaults to TCPIP, which selects dbmssocn (TCP/IP); any other stored
                    ' value selects dbnmpntw (named pipes).
                    If TORSATRARegistryHelper.GetRegValue("dbLib", "TCPIP") = "TCPIP" Then
                        strServerLib = "Network Library=dbmssocn;"
                    Else
                        strServerLib = "Network Library=dbnmpntw;"
                    End If
                    ' Mono's SqlClient refuses the Network Library keyword and takes the same choice
                    ' as a prefix of the server name.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then
                        strServer = IIf(strServerLib.Contains("dbmssocn"), "tcp:", "np:") & strServer
                        strServerLib = ""
                    End If


                    ' Security defaults to Trusted, which uses Windows authentication; any other
                    ' value uses the SQL login stored in SQLUser and SQLPass. Example: Server
                    ' SRV1, dbOutlookData Data, trusted and TCPIP give "Data Source=SRV1;Initial
                    ' Catalog=Data;Integrated Security=SSPI;Network Library=dbmssocn;". Under Mono
                    ' the same settings give "Data Source=tcp:SRV1;Initial Catalog=Data;Integrated
                    ' Security=SSPI;".
                    If TORSATRARegistryHelper.GetRegValue("Security", "Trusted") = "Trusted" Then
                        strConnection = "Data Source=" & strServer & ";Initial Catalog=" & strDB & ";Integrated Security=SSPI;"
                    Else
                        strConnection = "Data Source=" & strServer & ";Initial Catalog=" & strDB & ";User Id=" & TORSATRARegistryHelper.GetRegValue("SQLUser", "") & ";Password=" & TORSATRARegistryHelper.GetRegValue("SQLPass", "") & ";Persist Security Info = True;"
                    End If
                    ' The library keyword is appended after the credentials; under Mono it is
                    ' empty.
                    strConnection += strServerLib
                    ' The same choice is repeated for the security database, so both strings share
                    ' server, library and credentials and differ only in catalog.
                    If TORSATRARegistryHelper.GetRegValue("Security", "Trusted") = "Trusted" Then
                        strConnectionSec = "Data Source=" & strServer & ";Initial Catalog=" & strDBSec & ";Integrated Security=SSPI;"
                    Else
                        strConnectionSec = "Data Source=" & strServer & ";Initial Catalog=" & strDBSec & ";User Id=" & TORSATRARegistryHelper.GetRegValue("SQLUser", "") & ";Password=" & TORSATRARegistryHelper.GetRegValue("SQLPass", "") & ";Persist Security Info = True;"
                    End If
                    strConnectionSec += strServerLib
                End If
            End If

            g_cnn_String = strConnection
            g_cnnSec_String = strConnectionSec
            blnSuccess = True
        Catch ex As Exception
            Throw ex

        End Try
' Reached both by the early GoTo exits, with blnSuccess still False, and by normal completion.
ExitFunction:
        Return blnSuccess
    End Function

    Public Enum DefaultPaths
        Other
        Desktop
        MyComputer
        MyDocuments
        MyPictures
        CommonDocuments
        LastPath
        ShowPrompt
    End Enum

    Public glb_MessageID As Long
    Public glb_CompanyID As String
    Public Function GetNextNumber(ByVal strDocument As String, ByVal tmpCon As System.Data.SqlClient.SqlConnection, ByVal sqlTrans As System.Data.SqlClient.SqlTransaction) As Long
        Dim objCmd As SqlCommand
        Dim strSQL As String = ""
        Dim param As SqlParameter

        Try
            strSQL = ""
            'IMPORTANT: all params must be add in SAME order as they are within the sproc
            objCmd = New SqlCommand
            With objCmd
                .Transaction = sqlTrans
                .Connection = tmpCon

                .CommandText = "dbo.GetNextSystemNumber"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("@strDocument", strDocument))
                param = New SqlParameter("@tmpNextNumber", DbType.Int32)
                param.Direction = ParameterDirection.Output
                .Parameters.Add(param)
                .ExecuteNonQuery()

                ' The output parameter is read only after ExecuteNonQuery has completed, which is
                ' when its value is filled in.
                GetNextNumber = CLng(objCmd.Parameters("@tmpNextNumber").Value)

            End With

        Catch exSql As SqlException
            Throw exSql
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public glb_CompanyType As String
    Public glb_EmailSaved As Boolean = False
    ''' <summary>
    ''' Returns False when a stored message already links contact strContactID, as Customer or
    ''' Supplier, to the Outlook item strOutlookID, and True otherwise. It opens and closes its own
    ''' connection through g_cnn, so SetConnectionStrings must have run first. On any error inside
    ''' the Try, it shows a message box and returns True.
    ''' </summary>
    Public Function CheckEmailUnique(ByVal strContactID As String, ByVal strType As String, ByVal strOutlookID As String) As Boolean
        Dim blnAvailable As Boolean = True
        Dim strSQL As String = ""
        Dim tmpCon As SqlConnection
        Dim strTable As String
        Dim strTemp As String = ""
        tmpCon = g_cnn.Open
        Try
            ' Only "C" and "Customer" map to Customer; every other value, including an empty
            ' string, is treated as Supplier.
            If strType = "C" Or strType = "Customer" Then
                strTable = "Customer"
            Else
                strTable = "Supplier"
            End If
            strSQL = "SELECT Messages_Message.MessageID" _
                    & " FROM Messages_Message" _
                    & " RIGHT OUTER JOIN Messages_Associations ON Messages_Message.MessageID = Messages_Associations.AssociationMessageID" _
                    & " WHERE Messages_Associations.AssociationID = " & TORSATRADataChecks.SQLStringInput(strContactID, True, False) _
                    & " AND Messages_Associations.AssociationType = " & TORSATRADataChecks.SQLStringInput(strTable, True, False) _
                    & " AND OutlookID = " & TORSATRADataChecks.SQLStringInput(strOutlookID, True, False) & ";"
            ' An empty result from getRowValue is read as no matching row, meaning the e-mail is
            ' not yet filed for this contact.
            strTemp = BMSDBHelper.getRowValue(tmpCon, strSQL, 300)
            If strTemp = "" Then
                blnAvailable = True
            Else
                blnAvailable = False
            End If
        Catch ex As Exception
            MsgBox("Error In ProgressOutlookAddIn.GeneralStuff_bas.CheckEmailUnique" & vbCrLf & ex.Message.ToString)
        Finally
            ' The connection is closed directly rather than through DataConnection.Close; tmpCon
            ' is Nothing here when Open failed.
            If tmpCon IsNot Nothing Then
                tmpCon.Close()
            End If
        End Try
        Return blnAvailable
    End Function
    ''' <summary>
    ''' Turns a date string into a SQL Server expression using style 101 (mm/dd/yyyy). A non-empty
    ''' value is inserted unchanged between quotes, so it must already be in that format. An empty
    ''' value gives NULL, or today's date when blnAcceptsNull is False. A Nothing value throws on
    ''' Length and is rethrown.
    ''' </summary>
    Public Function SQLDateInputUS(ByVal strValue As String, Optional ByVal blnAcceptsNull As Boolean = True) As String
        Try
            If strValue.Length = 0 Then
                If Not blnAcceptsNull Then
                    ' Invariant culture keeps the slashes and digit order fixed whatever the
                    ' user's regional settings are.
                    SQLDateInputUS = "convert(datetime, '" & Date.Now.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 101)"
                Else
                    SQLDateInputUS = "NULL"
                End If

            Else
                SQLDateInputUS = "convert(datetime, '" & strValue & "', 101)"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public blnSendEmail As Boolean


    Public Class TORSATRARegistryHelper

        ''' <summary>
        ''' Deletes the whole vendor key under HKEY_CURRENT_USER\SOFTWARE, including the
        ''' ProgressPlus values used for connections. If the key is absent, the error is only shown
        ''' in a message box.
        ''' </summary>
        Public Shared Sub DeleteProgressRegistrySettings()
            Dim tmpReg As Microsoft.Win32.RegistryKey
            Try
                tmpReg = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                tmpReg.DeleteSubKeyTree("Solbeno Calvavex Solutions Ltd")
            Catch ex As Exception
                MsgBox("Error In ProgressPlusCommon.TORSATRAObjects.TORSATRARegistryHelper.DeleteProgressRegistrySettings" & vbCrLf & ex.Message.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Writes strValue as a string value under the ProgressPlus key, creating the key path if
        ''' needed; errors propagate to the caller.
        ''' </summary>
        Public Shared Sub SetRegValue(ByVal strKey As String, ByVal strValue As String)
            Try
                Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                Dim TORSATRAKey As Microsoft.Win32.RegistryKey = RegKey.CreateSubKey("Solbeno Calvavex Solutions Ltd")
                Dim ProgressKey As Microsoft.Win32.RegistryKey = TORSATRAKey.CreateSubKey("ProgressPlus")
                ProgressKey.SetValue(strKey, strValue.ToString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Returns the named value from the ProgressPlus key, or strDefault when the value is
        ''' absent. CreateSubKey creates the key path on first use, so even a read needs write
        ''' access to HKEY_CURRENT_USER\SOFTWARE. A non-string value is converted with CType.
        ''' </summary>
        Public Shared Function GetRegValue(ByVal strKey As String, Optional ByVal strDefault As String = "") As String
            Dim ValBack As String = ""
            Try
                Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                Dim TORSATRAKey As Microsoft.Win32.RegistryKey = RegKey.CreateSubKey("Solbeno Calvavex Solutions Ltd")
                Dim ProgressKey As Microsoft.Win32.RegistryKey = TORSATRAKey.CreateSubKey("ProgressPlus")
                ValBack = CType(ProgressKey.GetValue(strKey, strDefault), String)
                ProgressKey.Close()
                TORSATRAKey.Close()
                RegKey.Close()

            Catch ex As Exception
                Throw ex
            End Try
            Return ValBack
        End Function

    End Class
End Module
