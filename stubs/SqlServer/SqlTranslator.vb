' Stand-in for SQL Server and the Progress Plus database: turns the add-in's T-SQL into SQLite's.
' Only what the add-in writes: text joined with +, IF NOT EXISTS (...) INSERT, convert(datetime,
' 'MM/dd/yyyy', 101) and dbo. prefixes; the rest SQLite reads as it is.
Public Class SqlTranslator

    Public Shared Function Translate(ByVal strSql As String) As String
        Try
            strSql = Regex.Replace(strSql, "(\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase)
            strSql = Regex.Replace(strSql, "convert\s*\(\s*datetime\s*,\s*'(\d{1,2})/(\d{1,2})/(\d{4})([^']*)'\s*,\s*101\s*\)", AddressOf DateLiteral, RegexOptions.IgnoreCase)
            ' + outside string literals joins text: ||
            Dim objOut As New StringBuilder
            Dim blnLiteral As Boolean = False
            For Each chrC As Char In strSql
                If chrC = "'"c Then blnLiteral = Not blnLiteral
                objOut.Append(If(chrC = "+"c AndAlso Not blnLiteral, "||", chrC.ToString))
            Next
            strSql = objOut.ToString
            Return IfNotExistsInsert(strSql)
        Catch ex As Exception
            Console.WriteLine("Error In SqlServer.SqlTranslator.Translate" & vbCrLf & ex.Message.ToString)
            Return strSql
        End Try
    End Function

    ' convert(datetime, '12/16/2026 10:30', 101) -> '2026-12-16 10:30'
    Private Shared Function DateLiteral(ByVal objMatch As Match) As String
        Dim strTime As String = objMatch.Groups(4).Value.Trim
        Return "'" & objMatch.Groups(3).Value & "-" & objMatch.Groups(1).Value.PadLeft(2, "0"c) & "-" &
            objMatch.Groups(2).Value.PadLeft(2, "0"c) & If(strTime.Length > 0, " " & strTime, "") & "'"
    End Function

    ' IF NOT EXISTS (SELECT ...) INSERT INTO T (cols) VALUES (vals)
    '   -> INSERT INTO T (cols) SELECT vals WHERE NOT EXISTS (SELECT ...)
    Private Shared Function IfNotExistsInsert(ByVal strSql As String) As String
        Dim objIf As Match = Regex.Match(strSql, "^\s*IF\s+NOT\s+EXISTS\s*\(", RegexOptions.IgnoreCase)
        If Not objIf.Success Then Return strSql
        ' find the ) that closes EXISTS (, outside string literals
        Dim intStart As Integer = objIf.Index + objIf.Length
        Dim intDepth As Integer = 1
        Dim blnLiteral As Boolean = False
        Dim intEnd As Integer
        For intEnd = intStart To strSql.Length - 1
            Dim chrC As Char = strSql(intEnd)
            If chrC = "'"c Then blnLiteral = Not blnLiteral
            If Not blnLiteral AndAlso chrC = "("c Then intDepth += 1
            If Not blnLiteral AndAlso chrC = ")"c Then intDepth -= 1
            If intDepth = 0 Then Exit For
        Next
        If intDepth <> 0 Then Return strSql
        Dim objInsert As Match = Regex.Match(strSql.Substring(intEnd + 1), "^\s*INSERT\s+INTO\s+([^\s(]+)\s*\(([^)]*)\)\s*VALUES\s*\((.*)\)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not objInsert.Success Then Return strSql
        Return "INSERT INTO " & objInsert.Groups(1).Value & " (" & objInsert.Groups(2).Value & ") SELECT " & objInsert.Groups(3).Value &
            " WHERE NOT EXISTS (" & strSql.Substring(intStart, intEnd - intStart) & ")"
    End Function

End Class
