Namespace Cylaza.Mediware.CAS.SqlDataLayer
    Public Class PatientBLL
        ''' <summary>
        ''' A typed patient number in the form the patient table keeps: no spaces around it, in
        ''' capitals.
        ''' </summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            Return ptNo.Trim().ToUpper()
        End Function
    End Class
End Namespace
