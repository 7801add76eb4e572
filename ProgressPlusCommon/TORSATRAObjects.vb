Imports System.Data.SqlClient

Namespace TORSATRAObjects

    ''' <summary>
    ''' Turns values into T-SQL literals for SQL built as text.
    ''' </summary>
    Public Class TORSATRADataChecks

        ''' <summary>
        ''' Quotes strValue with its single quotes doubled. An empty or missing value gives NULL when
        ''' nulls are accepted, else ''. blnTrim trims the value first.
        ''' </summary>
        Public Shared Function SQLStringInput(ByVal strValue As String, ByVal blnAcceptsNull As Boolean, ByVal blnTrim As Boolean) As String
            Try
                If strValue Is Nothing Then strValue = ""
                If blnTrim Then strValue = Trim(strValue)
                If strValue.Length = 0 And blnAcceptsNull Then
                    SQLStringInput = "NULL"
                Else
                    SQLStringInput = "'" & Replace(strValue, "'", "''") & "'"
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Shared Function SQLBooleanInput(ByVal blnValue As Boolean) As String
            If blnValue Then
                Return "1"
            Else
                Return "0"
            End If
        End Function

        ''' <summary>
        ''' NULL when there is no date, else the date and time in the ISO form SQL Server reads the
        ''' same under every language setting.
        ''' </summary>
        Public Shared Function SQLNullableDateInput(ByVal dteValue As Nullable(Of DateTime)) As String
            If Not dteValue.HasValue Then
                Return "NULL"
            Else
                Return "'" & dteValue.Value.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
            End If
        End Function

        ''' <summary>
        ''' objDefault when objValue is Nothing or DBNull, else objValue.
        ''' </summary>
        Public Shared Function NullToValue(ByVal objValue As Object, ByVal objDefault As Object) As Object
            If objValue Is Nothing OrElse IsDBNull(objValue) Then
                Return objDefault
            Else
                Return objValue
            End If
        End Function

    End Class

    ''' <summary>
    ''' Runs SQL on the caller's connection and, where given, transaction. Errors reach the caller.
    ''' </summary>
    Public Class BMSDBHelper

        Public Shared Function getRowValue(ByVal tmpCon As SqlConnection, ByVal strSQL As String, ByVal intTimeout As Integer) As String
            Return getRowValue(tmpCon, strSQL, Nothing, intTimeout)
        End Function

        ''' <summary>
        ''' The first column of the first row as text; "" when there is no row or the value is NULL.
        ''' </summary>
        Public Shared Function getRowValue(ByVal tmpCon As SqlConnection, ByVal strSQL As String, ByVal sqlTrans As SqlTransaction, ByVal intTimeout As Integer) As String
            Dim objCmd As New SqlCommand(strSQL, tmpCon, sqlTrans)
            objCmd.CommandTimeout = intTimeout
            Return CStr(TORSATRADataChecks.NullToValue(objCmd.ExecuteScalar, ""))
        End Function

        Public Shared Function getDataTable(ByVal tmpCon As SqlConnection, ByVal strSQL As String, ByVal sqlTrans As SqlTransaction, ByVal intTimeout As Integer) As DataTable
            Dim objData As New DataTable
            Dim objCmd As New SqlCommand(strSQL, tmpCon, sqlTrans)
            objCmd.CommandTimeout = intTimeout
            Dim objAdapter As New SqlDataAdapter(objCmd)
            objAdapter.Fill(objData)
            Return objData
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement changed.
        ''' </summary>
        Public Shared Function SQLExecute(ByVal tmpCon As SqlConnection, ByVal strSQL As String, ByVal sqlTrans As SqlTransaction, ByVal intTimeout As Integer) As Integer
            Dim objCmd As New SqlCommand(strSQL, tmpCon, sqlTrans)
            objCmd.CommandTimeout = intTimeout
            Return objCmd.ExecuteNonQuery
        End Function

    End Class

End Namespace
