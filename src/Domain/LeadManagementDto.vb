Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' One lead as SavePage fills it for LeadManagementBLL.SaveLeadStatus. An empty LDCSLNO
    ''' makes a new lead; any other value is the number of the lead to update.
    ''' </summary>
    Public Class LeadManagementDto
        Public Property LDCSLNO As String
        ''' <summary>
        ''' Stored in LDC_FOR. The tests use "P" for a registered patient's lead and "O" for anyone
        ''' else.
        ''' </summary>
        Public Property LDC_FOR As String
        Public Property PtNo As String
        Public Property refPtno As String
        Public Property PtFullName As String
        ''' <summary>
        ''' Title code, stored in SA_CODE. The tests show that the saved gender follows the title's
        ''' SAC_SEX.
        ''' </summary>
        Public Property SalutationCode As String
        Public Property PtGender As String
        ''' <summary>
        ''' Written to LDD_DOB as a Date. LeadDetails gives it back as dd/MM/yyyy text.
        ''' </summary>
        Public Property PtDOB As Date
        ''' <summary>
        ''' The three age parts are stored as given in LDN_YEARAGE, LDN_MONTHAGE and LDN_DAYAGE.
        ''' SaveLeadStatus does not derive them from PtDOB.
        ''' </summary>
        Public Property YearAge As Integer
        Public Property MonthAge As Integer
        Public Property DayAge As Integer
        Public Property PtMobile As String
        Public Property PtAddress1 As String
        Public Property PtAddress2 As String
        Public Property PtAddress3 As String
        Public Property PtAddress4 As String
        Public Property PtEmail As String
        Public Property PtNationality As String
        ''' <summary>
        ''' The nationality code goes to NC_CODE, while PtNationality holds the name for
        ''' LDC_NATIONALITY.
        ''' </summary>
        Public Property PtNationalityCode As String
        Public Property PtRelationCode As String
        Public Property PtRegionCode As String
        Public Property PtState As String
        Public Property PtPinCode As String
        Public Property SourceofInf As String
        Public Property Leadtype As String
        Public Property PrefComm As String
        Public Property LeadTitle As String
        Public Property LeadDesc As String
        ''' <summary>
        ''' Goes to LDD_FDATE. LDate goes to LDD_DATE, which the tests expect to be the day of
        ''' saving.
        ''' </summary>
        Public Property FollowUpDt As Date
        Public Property LDate As Date
        Public Property mhcode As String
        Public Property UserCode As String
        ''' <summary>
        ''' Goes to FYC_CODE. The tests expect the code of the financial year that holds the saving
        ''' day.
        ''' </summary>
        Public Property FinYear As String
    End Class
End Namespace
