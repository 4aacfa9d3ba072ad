Namespace Cylaza.Mediware.CAS.SqlDataLayer
    Public Class SalutationBLL
    End Class
End Namespace
