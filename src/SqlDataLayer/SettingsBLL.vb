Namespace Cylaza.Mediware.CAS.SqlDataLayer
    Public Class SettingsBLL
        ''' <summary>
        ''' The nationality of that name, with its code NC_CODE.
        ''' </summary>
        Public Function GetNationality(ByVal nationality As String, ByVal filter1 As String, ByVal filter2 As String) As DataTable
            Return GetDataTable("SELECT NC_CODE, NCC_NATION FROM NATIONALITY WHERE NCC_NATION = @nation", "@nation", nationality)
        End Function

        ''' <summary>
        ''' The code of the financial year that holds the date.
        ''' </summary>
        Public Function GetFinancialYear(ByVal day As Date) As String
            Return GetDataTable("SELECT FYC_CODE FROM FINYEAR WHERE @day BETWEEN FYD_FROM AND FYD_TO", "@day", day).Rows(0)(0).ToString()
        End Function
    End Class
End Namespace
