Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.SqlDataLayer
    ''' <summary>
    ''' Reads the lists and lead rows for the lead form and writes a lead. Every query goes through
    ''' SqlHelper with named parameters, so values never enter the SQL text.
    ''' </summary>
    Public Class LeadManagementBLL
        ''' <summary>
        ''' The preferred communication with the given code, or all of them for an empty code.
        ''' </summary>
        Public Function GetCommunicationForLead(ByVal code As String) As DataTable
            ' With an empty code, the test "@code = ''" is true for every row, so the whole list
            ' comes back. With any other code, only rows whose CTC_CODE equals it match. The one
            ' @code parameter serves both places.
            Return GetDataTable("SELECT CTC_CODE, CTC_DESC FROM COMMUNICATION WHERE @code = '' OR CTC_CODE = @code ORDER BY CTC_DESC", "@code", code)
        End Function

        ''' <summary>
        ''' The lead type with the given code, or all of them for an empty code.
        ''' </summary>
        Public Function GetLeadType(ByVal code As String) As DataTable
            ' Same pattern as GetCommunicationForLead: an empty code lists every lead type sorted
            ' by description, and the tests expect each LTC_DESC to appear as a drop-down option.
            Return GetDataTable("SELECT LTC_CODE, LTC_DESC FROM LEADTYPE WHERE @code = '' OR LTC_CODE = @code ORDER BY LTC_DESC", "@code", code)
        End Function

        ''' <summary>
        ''' One saved lead, its dates as dd/MM/yyyy and the descriptions of its codes.
        ''' </summary>
        Public Function LeadDetails(ByVal slNo As String) As DataTable
            ' The LEFT JOINs keep the lead even when its state, region, relation or source code
            ' has no match; that description then comes back as DBNull. The dates are formatted in
            ' SQL so the page receives dd/MM/yyyy text. LDC_NATIONALITY is aliased NCC_NATION. An
            ' unknown number returns an empty table.
            Return GetDataTable("SELECT l.LDC_FOR, l.LDC_PTNO, l.ENC_REFPTNO, l.LDC_PTNAME, l.LDC_SEX, DATE_FORMAT(l.LDD_DOB, '%d/%m/%Y') AS LDD_DOB, " &
                                "l.LDN_YEARAGE, l.LDN_MONTHAGE, l.LDN_DAYAGE, l.SA_CODE, l.LDC_LOADD1, l.LDC_LOADD2, l.LDC_LOADD3, l.LDC_LOADD4, " &
                                "l.LDC_LOPIN, l.LDC_LOPHONE, l.ST_CODE, s.ST_DESC, l.NC_CODE, l.LDC_NATIONALITY AS NCC_NATION, r.RGC_DESC, l.RG_CODE, " &
                                "k.REC_DESC, l.RE_CODE, l.LDC_EMAIL, l.LTC_CODE, l.LDC_TITLE, l.LDC_DESC, DATE_FORMAT(l.LDD_FDATE, '%d/%m/%Y') AS LDD_FDATE, " &
                                "l.IS_CODE, i.IS_DESC, l.CTC_CODE FROM LEAD l LEFT JOIN STATE s ON s.ST_CODE = l.ST_CODE " &
                                "LEFT JOIN REGION r ON r.RG_CODE = l.RG_CODE LEFT JOIN RELATION k ON k.RE_CODE = l.RE_CODE " &
                                "LEFT JOIN INFOSOURCE i ON i.IS_CODE = l.IS_CODE WHERE l.LDN_SLNO = @slno", "@slno", slNo)
        End Function

        ''' <summary>
        ''' Stores a new lead when LDCSLNO is empty, else replaces the lead with that number.
        ''' </summary>
        Public Function SaveLeadStatus(ByVal dto As LeadManagementDto) As Boolean
            ' REPLACE deletes the row whose key matches and inserts the new one, so every column
            ' is rewritten from the dto; the tests show an existing LDN_SLNO keeps its number and
            ' stays a single row. The argument list must alternate name and value: @title carries
            ' SalutationCode and @leadtitle carries LeadTitle. MySQL counts a replaced row as a
            ' delete plus an insert, so any count above zero means saved.
            Return ExecuteNonQuery("REPLACE INTO LEAD (LDN_SLNO, LDC_FOR, LDC_PTNO, ENC_REFPTNO, LDC_PTNAME, SA_CODE, LDC_SEX, LDD_DOB, " &
                                   "LDN_YEARAGE, LDN_MONTHAGE, LDN_DAYAGE, LDC_LOADD1, LDC_LOADD2, LDC_LOADD3, LDC_LOADD4, LDC_LOPIN, LDC_LOPHONE, " &
                                   "LDC_EMAIL, LDC_NATIONALITY, NC_CODE, RE_CODE, RG_CODE, ST_CODE, IS_CODE, LTC_CODE, CTC_CODE, LDC_TITLE, LDC_DESC, " &
                                   "LDD_FDATE, LDD_DATE, MHC_CODE, USC_CODE, FYC_CODE) VALUES (NULLIF(@slno, ''), @for, @ptno, @refptno, @name, " &
                                   "@title, @sex, @dob, @years, @months, @days, @add1, @add2, @add3, @add4, @pin, @mobile, @email, @nation, " &
                                   "@nationcode, @relation, @region, @state, @source, @leadtype, @prefcomm, @leadtitle, @desc, @followup, @date, " &
                                   "@mhcode, @user, @finyear)",
                                   "@slno", dto.LDCSLNO, "@for", dto.LDC_FOR, "@ptno", dto.PtNo, "@refptno", dto.refPtno, "@name", dto.PtFullName,
                                   "@title", dto.SalutationCode, "@sex", dto.PtGender, "@dob", dto.PtDOB, "@years", dto.YearAge,
                                   "@months", dto.MonthAge, "@days", dto.DayAge, "@add1", dto.PtAddress1, "@add2", dto.PtAddress2,
                                   "@add3", dto.PtAddress3, "@add4", dto.PtAddress4, "@pin", dto.PtPinCode, "@mobile", dto.PtMobile,
                                   "@email", dto.PtEmail, "@nation", dto.PtNationality, "@nationcode", dto.PtNationalityCode,
                                   "@relation", dto.PtRelationCode, "@region", dto.PtRegionCode, "@state", dto.PtState,
                                   "@source", dto.SourceofInf, "@leadtype", dto.Leadtype, "@prefcomm", dto.PrefComm, "@leadtitle", dto.LeadTitle,
                                   "@desc", dto.LeadDesc, "@followup", dto.FollowUpDt, "@date", dto.LDate, "@mhcode", dto.mhcode,
                                   "@user", dto.UserCode, "@finyear", dto.FinYear) > 0
        End Function
    End Class
End Namespace
