Imports Xunit

''' <summary>
''' Saves leads through the page's form and checks the LEAD rows and the reopened page.
''' </summary>
Public Class SaveTests
    ''' <summary>A new lead for someone who is not a patient, as a user fills it in.</summary>
    Private Shared Function NewLead(mobile As String) As String()
        ' A complete, valid form. Each case in EachCheckStopsTheSaveWithItsWarning overrides
        ' single fields. Hidden code fields are posted directly, and "btSave=Save" acts as the
        ' click on the save button.
        Return {"cmbEnqFr=O", "cmbtitle=2", "txtFirstName=Asha Menon", "cmbGender=F", "txtDOB=10/02/1990", "txtAgeYears=36",
                "txtAgeMonths=10", "txtAgeDays=5", "txtAddress1=12 Lake Road", "txtAddress2=Kadavanthra", "txtAddress3=Kochi",
                "txtAddress4=Ernakulam", "txtPin=682020", "txtMobile=" & mobile, "txtEmail=asha@example.com", "hidState=KL",
                "hidRegion=S", "hidRelation=M", "hidSourceInfo=WEB", "cmbLeadType=SUR", "cmbPrefCom=EM",
                "txtleadtitle=Knee replacement", "txtdescription=Asks about the cost", "txtFollowupDate=20/12/2026", "btSave=Save"}
    End Function

    Private Shared Function UniqueMobile() As String
        ' The changing tick count gives each test its own mobile number, which is how the saved
        ' row is found in LDC_LOPHONE. An 18-digit tick count gives "9" followed by 9 digits.
        Return "9" & DateTime.Now.Ticks.ToString().Substring(9)
    End Function

    <Fact>
    Public Sub SavesANewLeadAndOpensItAgain()
        Dim client = SignIn()
        Dim mobile As String = UniqueMobile()
        ' The gender follows the title (Mrs.), whatever is posted. The e-mail has capitals and two dots.
        Dim saved As String = Post(client, GetPage(client, "leadmanagement.aspx"), NewLead(mobile).Concat({"cmbGender=M", "txtEmail=Asha.K.Menon@Example.health"}).ToArray())
        Assert.Equal({"Info: Data saved successfully"}, Messages(saved))
        ' After a successful save, the form comes back empty.
        Assert.Equal("", Value(saved, "txtFirstName"))
        ' Single() also checks that exactly one row has this mobile. The FINYEAR join supplies the
        ' year code expected for today.
        Dim row As DataRow = Query("SELECT l.*, CURDATE() AS TODAY, f.FYC_CODE AS THISYEAR FROM LEAD l JOIN FINYEAR f ON CURDATE() BETWEEN f.FYD_FROM AND f.FYD_TO WHERE LDC_LOPHONE = @p0", mobile).Rows.Cast(Of DataRow).Single()
        ' The name is stored in capitals while the e-mail keeps its case. Nationality falls back
        ' to the default because the box is not posted. USC_CODE and MHC_CODE come from the
        ' session that SignIn set.
        Assert.Equal({"O", "ASHA MENON", "2", "F", "Asha.K.Menon@Example.health", "INDIAN", "IN", "KL", "S", "M", "WEB", "SUR", "EM", "TESTER", "H1", row("THISYEAR").ToString()},
                     {"LDC_FOR", "LDC_PTNAME", "SA_CODE", "LDC_SEX", "LDC_EMAIL", "LDC_NATIONALITY", "NC_CODE", "ST_CODE", "RG_CODE", "RE_CODE", "IS_CODE", "LTC_CODE", "CTC_CODE", "USC_CODE", "MHC_CODE", "FYC_CODE"}.Select(Function(c) row(c).ToString()))
        ' The dates are compared as Date values: birth, follow-up, and LDD_DATE, which must be
        ' today.
        Assert.Equal({New Date(1990, 2, 10), New Date(2026, 12, 20), CDate(row("TODAY"))}, {CDate(row("LDD_DOB")), CDate(row("LDD_FDATE")), CDate(row("LDD_DATE"))})

        Dim opened As String = GetPage(client, "leadmanagement.aspx?ldcslno=" & row("LDN_SLNO").ToString())
        ' The reopened page shows descriptions, not codes, for state, region, relation and source,
        ' taken from LeadDetails' joins.
        Dim shown = {"O", "2", "ASHA MENON", "F", "10/02/1990", "36", "10", "5", "12 Lake Road", "682020", mobile, "Asha.K.Menon@Example.health", "KERALA", "INDIAN", "SOUTH", "MOTHER", "WEBSITE", "SUR", "EM", "Knee replacement", "Asks about the cost", "20/12/2026"}
        Assert.Equal(shown, {"cmbEnqFr", "cmbtitle", "txtFirstName", "cmbGender", "txtDOB", "txtAgeYears", "txtAgeMonths", "txtAgeDays", "txtAddress1", "txtPin", "txtMobile", "txtEmail", "txtState", "txtNationality", "txtRegion", "txtRelation", "txtSourceInfo", "cmbLeadType", "cmbPrefCom", "txtleadtitle", "txtdescription", "txtFollowupDate"}.Select(Function(id) Value(opened, id)))
    End Sub

    <Fact>
    Public Sub SavingAnOpenedLeadUpdatesItAndTheNextLeadIsNew()
        Dim client = SignIn()
        Dim mobile As String = UniqueMobile()
        Post(client, GetPage(client, "leadmanagement.aspx"), NewLead(mobile))
        Dim slno As String = Query("SELECT LDN_SLNO FROM LEAD WHERE LDC_LOPHONE = @p0", mobile).Rows(0)(0).ToString()
        Dim opened As String = GetPage(client, "leadmanagement.aspx?ldcslno=" & slno)
        ' Posting the opened page keeps its lead number, so the save replaces that row.
        Dim saved As String = Post(client, opened, "txtdescription=Wants a date in January", "btSave=Save")
        Assert.Equal({"Info: Data saved successfully"}, Messages(saved))
        Dim rows = Query("SELECT LDN_SLNO, LDC_DESC FROM LEAD WHERE LDC_LOPHONE = @p0", mobile).Rows
        ' One row with the same number and the new description shows that the save updated the
        ' lead rather than adding one.
        Assert.Equal(1, rows.Count)
        Assert.Equal({slno, "Wants a date in January"}, {rows(0)(0).ToString(), rows(0)(1).ToString()})

        ' The form is reset for the next entry: the lead saved on it is a new one.
        Dim nextMobile As String = UniqueMobile()
        ' Posting the page returned by the save must create a new lead. This shows the saved
        ' lead's number is not carried into the next entry.
        Post(client, saved, NewLead(nextMobile))
        Assert.Equal("Wants a date in January", Query("SELECT LDC_DESC FROM LEAD WHERE LDN_SLNO = @p0", slno).Rows(0)(0).ToString())
        Assert.Equal(1, Query("SELECT * FROM LEAD WHERE LDC_LOPHONE = @p0", nextMobile).Rows.Count)
    End Sub

    <Theory>
    <InlineData("Patient Id cannot be blank", "chkWithPt=on")>
    <InlineData("With Patient Id check Required", "cmbEnqFr=P", "txtPatientID=P1")>
    <InlineData("First name cannot be blank", "txtFirstName=")>
    <InlineData("Date of birth cannot be blank", "txtDOB= ")>
    <InlineData("Enter valid date of birth in dd/mm/yyyy format", "txtDOB=1990-02-10")>
    <InlineData("Not a valid email id", "txtEmail=asha.example.com")>
    <InlineData("Enter Lead Type", "cmbLeadType=0")>
    <InlineData("Enter Preffered Communication", "cmbPrefCom=0")>
    <InlineData("Enter Lead Title", "txtleadtitle=")>
    <InlineData("Enter Lead Description", "txtdescription=")>
    <InlineData("Enter Follow up date", "txtFollowupDate=")>
    <InlineData("Enter valid follow up date in dd/mm/yyyy format", "txtFollowupDate=20-12-2026")>
    <InlineData("No such patient.", "chkWithPt=on", "cmbEnqFr=P", "txtPatientID=T-NOT-REGISTERED")>
    Public Sub EachCheckStopsTheSaveWithItsWarning(warning As String, ParamArray changes() As String)
        Dim client = SignIn()
        Dim mobile As String = UniqueMobile()
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), NewLead(mobile).Concat(changes).ToArray())
        ' Contains is used because other warnings may be shown with the expected one.
        Assert.Contains("Warning: " & warning, Messages(page))
        ' No row with this mobile means the failed check stopped the save entirely.
        Assert.Equal(0, Query("SELECT * FROM LEAD WHERE LDC_LOPHONE = @p0", mobile).Rows.Count)
    End Sub
End Class
