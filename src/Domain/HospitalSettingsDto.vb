Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalSettingsDto
    End Class
End Namespace
