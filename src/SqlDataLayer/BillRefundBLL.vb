Namespace Cylaza.Mediware.CAS.SqlDataLayer
    Public Class BillRefundBLL
        ''' <summary>
        ''' The database server's date as dd/MM/yyyy.
        ''' </summary>
        Public Function GetDate() As String
            Return GetDataTable("SELECT DATE_FORMAT(CURDATE(), '%d/%m/%Y')").Rows(0)(0).ToString()
        End Function
    End Class
End Namespace
