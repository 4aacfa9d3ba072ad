Namespace Cylaza.Mediware.CAS.Domain
    Public Class ReceiptDTO
    End Class
End Namespace
