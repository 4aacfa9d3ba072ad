Namespace Cylaza.Mediware.CAS.SqlDataLayer
    Public Class RegistrationBLL
        ''' <summary>
        ''' The title with the given code, or every title for an empty code: SaCode, SaAlias and
        ''' the sex that goes with it, SAC_SEX.
        ''' </summary>
        Public Function GetSalutationForRegistration(ByVal saCode As String) As DataTable
            Return GetDataTable("SELECT SA_CODE AS SaCode, SAC_ALIAS AS SaAlias, SAC_SEX FROM SALUTATION WHERE @code = '' OR SA_CODE = @code ORDER BY SA_CODE", "@code", saCode)
        End Function

        ''' <summary>
        ''' The registration settings: OPC_NATION is the default nationality.
        ''' </summary>
        Public Function GetPatientRegistrationDetails() As DataTable
            Return GetDataTable("SELECT OPC_NATION FROM REGSETTINGS")
        End Function

        ''' <summary>
        ''' The number of patients with this number: "0" when there is none.
        ''' </summary>
        Public Function CheckValidOpNumber(ByVal ptNo As String) As String
            Return GetDataTable("SELECT COUNT(*) FROM PATIENT WHERE PTC_PTNO = @ptno", "@ptno", ptNo).Rows(0)(0).ToString()
        End Function

        ''' <summary>
        ''' The date of the patient's death register entry as dd/MM/yyyy, or "0" when there is none.
        ''' </summary>
        Public Function CheckDeathOfPatient(ByVal ptNo As String, ByVal flag As Integer) As String
            Dim dt As DataTable = GetDataTable("SELECT DATE_FORMAT(DRD_DATE, '%d/%m/%Y') FROM DEATHREGISTER WHERE PTC_PTNO = @ptno", "@ptno", ptNo)
            If dt.Rows.Count = 0 Then
                Return "0"
            End If
            Return dt.Rows(0)(0).ToString()
        End Function

        ''' <summary>
        ''' The patient's block row, if any: PTC_STOP ("Y" stops the patient).
        ''' </summary>
        Public Function CheckBlockPatient(ByVal ptNo As String) As DataTable
            Return GetDataTable("SELECT PTC_STOP FROM PATIENTBLOCK WHERE PTC_PTNO = @ptno", "@ptno", ptNo)
        End Function

        ''' <summary>
        ''' The patient's details with the descriptions of their region, state and relation.
        ''' </summary>
        Public Function GetPatientById(ByVal ptNo As String, ByVal filter1 As String, ByVal filter2 As String, ByVal filter3 As String) As DataTable
            Return GetDataTable("SELECT p.PTC_FIRSTNAME AS FIRSTNAME, p.PTC_PTNAME, p.PTD_DOB, p.PTN_YEARAGE, p.PTN_MONTHAGE, p.PTN_DAYAGE, " &
                                "p.PTC_LOADD1, p.PTC_LOADD2, p.PTC_LOADD3, p.PTC_LOADD4, r.RGC_DESC AS REGION, p.RG_CODE AS REGIONCODE, " &
                                "s.ST_DESC, p.ST_CODE AS st_code, p.PTC_LOPIN, p.PTC_MOBILE, p.PTC_NATIONALITY, p.NC_CODE AS NATIONALCODE, " &
                                "k.REC_DESC AS KINRELATION, p.RE_CODE AS RELATIONCODE, p.SA_CODE AS SalutationCode, p.PTC_SEX, p.PTC_EMAIL " &
                                "FROM PATIENT p LEFT JOIN REGION r ON r.RG_CODE = p.RG_CODE LEFT JOIN STATE s ON s.ST_CODE = p.ST_CODE " &
                                "LEFT JOIN RELATION k ON k.RE_CODE = p.RE_CODE WHERE p.PTC_PTNO = @ptno", "@ptno", ptNo)
        End Function
    End Class
End Namespace
