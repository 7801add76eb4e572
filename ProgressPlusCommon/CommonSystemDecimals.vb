''' <summary>
''' Holds shared, writable decimal-place counts and numeric format strings for costs, prices,
''' quantities, percentages and exchange rates.
''' </summary>
Public Class CommonSystemDecimals
    Public Shared Places_Costs As Integer = 2
    Public Shared Places_UnitPrices As Integer = 2
    Public Shared Places_NetPrices As Integer = 2
    Public Shared Places_Qtys As Integer = 2
    Public Shared Places_Percentages As Integer = 2
    ''' <summary>
    ''' Four places here match the four decimals in Format_ExchangeRate.
    ''' </summary>
    Public Shared Places_ExchangeRate As Integer = 4

    Public Shared Format_Costs As String = "£#,##0.00"
    Public Shared Format_NetPrices As String = "£#,##0.00"
    ''' <summary>
    ''' The FC formats are the same pattern without the pound sign.
    ''' </summary>
    Public Shared Format_NetPricesFC As String = "#,##0.00"
    Public Shared Format_UnitPrices As String = "£#,##0.00"
    Public Shared Format_UnitPricesFC As String = "#,##0.00"
    Public Shared Format_Qtys As String = "#,##0.00"
    Public Shared Format_Percentages As String = "#,##0.00"
    Public Shared Format_ExchangeRate As String = "#,##0.0000"
End Class
