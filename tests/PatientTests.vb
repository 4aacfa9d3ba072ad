Imports Xunit

''' <summary>
''' Drives the patient search and the "P" enquiry on the lead page against patients inserted
''' straight into the database.
''' </summary>
Public Class PatientTests
    ''' <summary>
    ''' Registers a patient as the registration part of the program would, and returns the number.
    ''' A patient without a birth date has no first name either, only the full name.
    ''' </summary>
    Private Shared Function NewPatient(Optional dob As Object = "1985-06-15") As String
        ' "T" plus 12 upper-case hex digits from a new Guid gives a fresh 13-character number for
        ' each call, so runs do not meet rows left by earlier ones.
        Dim ptNo As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()
        ' The INSERT names no columns, so the values follow PATIENT's column order. The month age
        ' is NULL, and the codes C, KL, IN and S are what the later tests expect to see resolved
        ' to descriptions. A Nothing dob also leaves the first name empty.
        Query("INSERT INTO PATIENT VALUES (@p0, 'LATHA NAIR', @p1, '2', 'F', @p2, 40, NULL, 3, '4 Beach Road', 'Fort', 'Kochi', 'Ernakulam', " &
              "'C', 'KL', '682001', '9447000000', 'INDIAN', 'IN', 'S', 'latha@example.com')", ptNo, If(dob Is Nothing, "", "Latha"), dob)
        Return ptNo
    End Function

    ''' <summary>
    ''' The order must match the expected arrays. The first 16 are boxes that switching back to "O"
    ''' empties; the last two are the title and gender lists, which Take(16) leaves out.
    ''' </summary>
    Private Shared ReadOnly Demographics() As String = {"txtFirstName", "txtDOB", "txtAgeYears", "txtAgeMonths", "txtAgeDays", "txtAddress1", "txtAddress2",
        "txtAddress3", "txtAddress4", "txtRegion", "txtState", "txtPin", "txtMobile", "txtNationality", "txtRelation", "txtEmail", "cmbtitle", "cmbGender"}

    <Fact>
    Public Sub PatientSearchNormalisesTheIdAndChecksThePatient()
        Dim ptNo As String = NewPatient()
        Dim client = SignIn()
        ' The ID is posted in lower case with spaces around it. The page must show it trimmed and
        ' in capitals, as PatientNumberConvert does, and raise no warning.
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), "chkWithPt=on", "txtPatientID= " & ptNo.ToLower() & " ", "__EVENTTARGET=btPatientSearch")
        Assert.Equal(ptNo, Value(page, "txtPatientID"))
        Assert.Empty(Messages(page))
        Assert.Equal({"Warning: Enter Valid Patient ID"}, Messages(Post(client, page, "txtPatientID=", "__EVENTTARGET=btPatientSearch")))
    End Sub

    <Theory>
    <InlineData(False, Nothing, Nothing, "Warning: No such patient.")>
    <InlineData(True, "2026-01-05", Nothing, "Warning: Already entered in death register. Cannot enter.")>
    <InlineData(True, Nothing, "Y", "Warning: The patient is blocked.")>
    <InlineData(True, Nothing, "N", Nothing)>
    Public Sub PatientSearchWarnsOfUnknownDeadAndBlockedPatients(registered As Boolean, died As String, blockStop As String, warning As String)
        ' "T-NOT-REGISTERED" has hyphens, so it can never equal a number that NewPatient makes.
        Dim ptNo As String = If(registered, NewPatient(), "T-NOT-REGISTERED")
        If died IsNot Nothing Then Query("INSERT INTO DEATHREGISTER VALUES (@p0, @p1)", ptNo, died)
        ' A block row stops the search only when PTC_STOP is "Y"; the "N" case expects no warning
        ' at all.
        If blockStop IsNot Nothing Then Query("INSERT INTO PATIENTBLOCK VALUES (@p0, @p1)", ptNo, blockStop)
        Dim client = SignIn()
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), "chkWithPt=on", "txtPatientID=" & ptNo, "__EVENTTARGET=btPatientSearch")
        ' A Nothing warning means the page must show no message at all, not merely omit that one.
        Assert.Equal(If(warning Is Nothing, {}, {warning}), Messages(page))
    End Sub

    <Theory>
    <InlineData("With Patient ID check Required", "txtPatientID=T1")>
    <InlineData("Enter Patient ID", "chkWithPt=on")>
    Public Sub EnquiryForPatientNeedsTheBoxAndAnId(warning As String, change As String)
        Dim client = SignIn()
        ' Choosing "P" needs both the ticked box and an ID. Each case leaves one of them out, and
        ' the test expects its warning with the fields left editable.
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), change, "cmbEnqFr=P", "__EVENTTARGET=cmbEnqFr")
        Assert.Equal({"Warning: " & warning}, Messages(page))
        Assert.False(IsDisabled(page, "txtFirstName"))
    End Sub

    <Fact>
    Public Sub EnquiryForPatientLoadsAndLocksTheRecordAndSavesAPatientLead()
        Dim ptNo As String = NewPatient()
        Dim client = SignIn()
        ' With the box ticked and a known ID, choosing "P" fills the form from GetPatientById.
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), "chkWithPt=on", "txtPatientID=" & ptNo, "cmbEnqFr=P", "__EVENTTARGET=cmbEnqFr")
        ' The age boxes stay empty because the patient has a birth date. Region, state and
        ' relation show descriptions from the joins, and the last two items are the title code and
        ' sex.
        Assert.Equal({"Latha", "15/06/1985", "", "", "", "4 Beach Road", "Fort", "Kochi", "Ernakulam", "CENTRAL", "KERALA", "682001", "9447000000", "INDIAN", "SPOUSE", "latha@example.com", "2", "F"},
                     Demographics.Select(Function(id) Value(page, id)))
        Assert.Equal({"C", "KL", "IN", "S"}, {"hidRegion", "hidState", "hidNationality", "hidRelation"}.Select(Function(id) Value(page, id)))
        ' The page passes the birth date to the client-side SetAge script rather than filling the
        ' age boxes itself.
        Assert.Contains("SetAge('15/06/1985');", page)
        Assert.All(Demographics, Sub(id) Assert.True(IsDisabled(page, id), id))

        ' Post leaves out disabled fields as a browser does, so the patient's details reach the
        ' save only from the server side. The query below checks that they were stored.
        Dim saved As String = Post(client, page, "cmbLeadType=HC", "cmbPrefCom=PH", "txtleadtitle=Health check-up", "txtdescription=For her mother", "txtFollowupDate=05/01/2027", "btSave=Save")
        Assert.Equal({"Info: Data saved successfully"}, Messages(saved))
        ' The stored name is the patient's first name in capitals, together with the stored birth
        ' date.
        Dim slno As String = Query("SELECT LDN_SLNO FROM LEAD WHERE LDC_PTNO = @p0 AND LDC_FOR = 'P' AND LDC_PTNAME = 'LATHA' AND LDD_DOB = '1985-06-15'", ptNo).Rows(0)(0).ToString()
        ' Opening a saved "P" lead by ldcslno restores the ID and locks the fields again.
        Dim opened As String = GetPage(client, "leadmanagement.aspx?ldcslno=" & slno)
        Assert.Equal(ptNo, Value(opened, "txtPatientID"))
        Assert.All(Demographics, Sub(id) Assert.True(IsDisabled(opened, id), id))

        ' Back to "O": the patient's details are cleared and the fields unlocked.
        Dim cleared As String = Post(client, page, "cmbEnqFr=O", "__EVENTTARGET=cmbEnqFr")
        Assert.All(Demographics.Take(16), Sub(id) Assert.Equal("", Value(cleared, id)))
        Assert.All(Demographics, Sub(id) Assert.False(IsDisabled(cleared, id), id))
    End Sub

    <Fact>
    Public Sub PatientWithoutDateOfBirthShowsTheStoredAgeAndTakesTheDateToSave()
        ' A patient with no birth date, whose first name is also empty.
        Dim ptNo As String = NewPatient(Nothing)
        Dim client = SignIn()
        Dim page As String = Post(client, GetPage(client, "leadmanagement.aspx"), "chkWithPt=on", "txtPatientID=" & ptNo, "cmbEnqFr=P", "__EVENTTARGET=cmbEnqFr")
        ' The full name fills the first-name box and the stored ages are shown. The NULL month age
        ' appears as "00".
        Assert.Equal({"LATHA NAIR", "", "40", "00", "3"}, Demographics.Take(5).Select(Function(id) Value(page, id)))
        ' The birth-date box stays editable, so the user can supply the missing date.
        Assert.False(IsDisabled(page, "txtDOB"))
        Dim saved As String = Post(client, page, "txtDOB=15/06/1985", "cmbLeadType=HC", "cmbPrefCom=PH", "txtleadtitle=Review", "txtdescription=Knee pain", "txtFollowupDate=05/01/2027", "btSave=Save")
        Assert.Equal({"Info: Data saved successfully"}, Messages(saved))
        ' The typed date is saved as LDD_DOB alongside the stored year age.
        Assert.Equal(1, Query("SELECT * FROM LEAD WHERE LDC_PTNO = @p0 AND LDD_DOB = '1985-06-15' AND LDN_YEARAGE = 40", ptNo).Rows.Count)
    End Sub
End Class
