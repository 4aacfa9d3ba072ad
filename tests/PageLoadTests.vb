Imports System.Net
Imports Xunit

''' <summary>
''' Loads the lead page once without a session and once signed in, and checks it against the
''' database.
''' </summary>
Public Class PageLoadTests
    <Fact>
    Public Sub VisitorWithoutSessionIsSentToSignIn()
        ' NewClient does not follow redirects, so the 302 that CheckSession sends is seen as it
        ' is.
        Dim response = NewClient().GetAsync("leadmanagement.aspx").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' The Location header must end with /signin.ashx, the page that the SignInUrl setting
        ' names.
        Assert.EndsWith("/signin.ashx", response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub SignedInUserSeesTheListsDateAndNationalityFromTheDatabase()
        Dim page As String = GetPage(SignIn(), "leadmanagement.aspx")
        ' Each title alias, lead type and communication description must appear as the text of an
        ' option. UNION ALL keeps duplicates, but each row is only checked with Contains.
        For Each row As DataRow In Query("SELECT SAC_ALIAS FROM SALUTATION UNION ALL SELECT LTC_DESC FROM LEADTYPE UNION ALL SELECT CTC_DESC FROM COMMUNICATION").Rows
            Assert.Contains(">" & row(0).ToString() & "</option>", page)
        Next
        ' The registration date box holds the database server's date in the same dd/MM/yyyy form
        ' that BillRefundBLL.GetDate produces.
        Assert.Equal(Query("SELECT DATE_FORMAT(CURDATE(), '%d/%m/%Y')").Rows(0)(0).ToString(), Value(page, "txtRegDate"))
        ' The default nationality is REGSETTINGS.OPC_NATION, joined to NATIONALITY to get its
        ' code. The visible box shows the name and the hidden field holds the code.
        Dim nationality As DataRow = Query("SELECT NCC_NATION, NC_CODE FROM REGSETTINGS JOIN NATIONALITY ON NCC_NATION = OPC_NATION").Rows(0)
        Assert.Equal(nationality(0).ToString(), Value(page, "txtNationality"))
        Assert.Equal(nationality(1).ToString(), Value(page, "hidNationality"))
        ' On a fresh page, gender is preset to the sex of the first title in SA_CODE order.
        Assert.Equal(Query("SELECT SAC_SEX FROM SALUTATION ORDER BY SA_CODE").Rows(0)(0).ToString(), Value(page, "cmbGender"))
    End Sub
End Class
