Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientDto
    End Class
End Namespace
