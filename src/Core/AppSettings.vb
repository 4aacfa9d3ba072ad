Namespace Cylaza.Mediware.CAS.Core
    Public Class AppSettings
    End Class
End Namespace
