' Records a sales lead (an enquiry) for either a registered patient ("P") or another party ("O"),
' and can reopen a saved lead when the URL carries an ldcslno value. Page_Load runs on every
' request. It sets gender from the chosen title and fills in a default nationality. On the first
' request it also binds the lists, sets the registration date from the server and loads any
' requested lead. Choosing an enquiry type or searching for a patient runs ValidationForPt and
' LoadPatient, which fill the demographic fields and lock them. SavePage checks the form in a
' fixed order, stops at the first problem with a message sent through RunScript, and otherwise
' passes a LeadManagementDto to SaveLeadStatus. Hidden fields hold the codes behind the displayed
' names, and hidPrevSlno holds the number of the lead being edited.
Imports System.Reflection
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Globalization

Public Class Leadmanagement
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper for the session check, date parsing and formatting, log writing and the
    ''' success script.
    ''' </summary>
    Dim _genfun As New GenFunction
    ''' <summary>
    ''' Used for nationality lookups and for the financial year sent with each save.
    ''' </summary>
    Dim _SettingsBLL As New SettingsBLL()


    ''' <summary>
    ''' Load runs before control events, so on a postback the gender set here from the title
    ''' replaces the posted gender before any click or change handler reads it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            Dim regBLL As New RegistrationBLL
            Dim leadBLL As New LeadManagementBLL
            _genfun.CheckSession()
            ' If UserCode is missing from the session, ToString throws, and the Catch logs it and
            ' skips the rest of the load, including the first-time list binding.
            hfuserCode.Value = Session("UserCode").ToString()
            hfmhcode.Value = Session("HoCode")
            ' The gender list follows the title: the first salutation row for the selected title
            ' supplies SAC_SEX.
            Dim salutationdata As DataTable = regBLL.GetSalutationForRegistration(cmbtitle.SelectedValue)
            If salutationdata.Rows.Count > 0 Then
                cmbGender.SelectedValue = salutationdata.Rows(0)("SAC_SEX").ToString()
            End If

            ' Runs on every request while the box is empty, so a nationality blanked by ClearForm
            ' is filled with the default again on the next request. Row 0 must exist; an empty
            ' table throws, and the Catch logs it.
            If txtNationality.Value = "" Then
                Dim dtDefault As DataTable = regBLL.GetPatientRegistrationDetails()
                txtNationality.Value = dtDefault.Rows(0)("OPC_NATION").ToString()
                If txtNationality.Value <> "" Then
                    Dim _natdata As DataTable = _SettingsBLL.GetNationality(txtNationality.Value, "", "")
                    If _natdata.Rows.Count > 0 Then
                        ' The hidden field keeps the NC_CODE that matches the displayed
                        ' nationality name; SavePage sends this code.
                        hidNationality.Value = _natdata.Rows(0)("NC_CODE").ToString()
                    End If
                End If
            End If


            ' Binding happens only on the first request. On later postbacks the lists keep their
            ' items and selections through view state.
            If Not IsPostBack Then
                cmbtitle.DataSource = regBLL.GetSalutationForRegistration("")
                cmbtitle.DataTextField = "SaAlias"
                cmbtitle.DataValueField = "SaCode"
                cmbtitle.DataBind()

                cmbPrefCom.DataSource = leadBLL.GetCommunicationForLead("")
                cmbPrefCom.DataTextField = "CTC_DESC"
                cmbPrefCom.DataValueField = "CTC_CODE"
                cmbPrefCom.DataBind()
                ' The "0" placeholder is the value SavePage tests for to reject "no choice"; the
                ' same applies to the lead type list below.
                cmbPrefCom.Items.Insert(0, New ListItem("--Select--", "0"))

                cmbLeadType.DataSource = leadBLL.GetLeadType("")
                cmbLeadType.DataTextField = "LTC_DESC"
                cmbLeadType.DataValueField = "LTC_CODE"
                cmbLeadType.DataBind()
                cmbLeadType.Items.Insert(0, New ListItem("--Select--", "0"))

                Dim _RefundBLL As New BillRefundBLL
                ' The server date arrives as text, is parsed as dd/MM/yyyy and is written back in
                ' the same format, so the registration date comes from the server and not the
                ' browser.
                Dim serverDate As String = _RefundBLL.GetDate()
                Dim setDate As Date
                _genfun.ConvertToDate(serverDate, setDate, "dd/MM/yyyy")
                txtRegDate.Value = _genfun.GetDateString(setDate, "dd/MM/yyyy")
                ' This call comes after the binding so that LoadLead can select the stored title,
                ' lead type and communication codes among the bound items.
                If Request("ldcslno") <> "" Then
                    LoadLead(Request("ldcslno"))
                End If

            End If


        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Fills the form from the saved lead and puts its number in hidPrevSlno, which SavePage sends
    ''' as LDCSLNO. A stored code that is not in a list makes the SelectedValue assignment throw, so
    ''' filling stops there and the Catch logs it.
    ''' </summary>
    Private Sub LoadLead(ByVal LDC_SLNO As String)

        Dim leadBAL As New LeadManagementBLL
        Dim dt As New DataTable
        Try

            dt = leadBAL.LeadDetails(LDC_SLNO)
            If dt.Rows.Count > 0 Then
                hidPrevSlno.Value = LDC_SLNO
                cmbEnqFr.SelectedValue = dt.Rows(0)("LDC_FOR").ToString()
                ' The patient id is stored in a different column for each enquiry type: LDC_PTNO
                ' for "P" and ENC_REFPTNO for "O". SavePage writes it the same way, to PtNo or
                ' refPtno.
                If cmbEnqFr.SelectedValue = "P" Then
                    txtPatientID.Value = dt.Rows(0)("LDC_PTNO").ToString()
                ElseIf cmbEnqFr.SelectedValue = "O" Then
                    txtPatientID.Value = dt.Rows(0)("ENC_REFPTNO").ToString()
                End If
                ' The "with patient" box is ticked whenever an id was found, whatever the enquiry
                ' type.
                If txtPatientID.Value.Trim() <> "" Then

                    chkWithPt.Checked = True
                End If

                txtFirstName.Value = dt.Rows(0)("LDC_PTNAME").ToString()
                txtFirstName.Attributes.Add("title", dt.Rows(0)("LDC_PTNAME").ToString())
                cmbGender.SelectedValue = dt.Rows(0)("LDC_SEX").ToString()
                txtDOB.Value = dt.Rows(0)("LDD_DOB").ToString()
                txtAgeYears.Value = dt.Rows(0)("LDN_YEARAGE").ToString()
                txtAgeMonths.Value = dt.Rows(0)("LDN_MONTHAGE").ToString()
                txtAgeDays.Value = dt.Rows(0)("LDN_DAYAGE").ToString()
                cmbtitle.SelectedValue = dt.Rows(0)("SA_CODE").ToString()
                txtAddress1.Value = dt.Rows(0)("LDC_LOADD1").ToString()
                txtAddress2.Value = dt.Rows(0)("LDC_LOADD2").ToString()
                txtAddress3.Value = dt.Rows(0)("LDC_LOADD3").ToString()
                txtAddress4.Value = dt.Rows(0)("LDC_LOADD4").ToString()
                txtPin.Value = dt.Rows(0)("LDC_LOPIN").ToString()
                txtMobile.Value = dt.Rows(0)("LDC_LOPHONE").ToString()

                hidState.Value = dt.Rows(0)("ST_CODE").ToString()
                txtState.Value = dt.Rows(0)("ST_DESC").ToString()

                hidNationality.Value = dt.Rows(0)("NC_CODE").ToString()
                txtNationality.Value = dt.Rows(0)("NCC_NATION").ToString()

                txtRegion.Value = dt.Rows(0)("RGC_DESC").ToString()
                hidRegion.Value = dt.Rows(0)("RG_CODE").ToString()

                txtRelation.Value = dt.Rows(0)("REC_DESC").ToString()
                hidRelation.Value = dt.Rows(0)("RE_CODE").ToString()


                txtEmail.Value = dt.Rows(0)("LDC_EMAIL").ToString()
                cmbLeadType.SelectedValue = dt.Rows(0)("LTC_CODE").ToString()
                txtleadtitle.Value = dt.Rows(0)("LDC_TITLE").ToString()
                txtdescription.Value = dt.Rows(0)("LDC_DESC").ToString()
                txtFollowupDate.Value = dt.Rows(0)("LDD_FDATE").ToString()
                hidSourceInfo.Value = dt.Rows(0)("IS_CODE").ToString()
                txtSourceInfo.Value = dt.Rows(0)("IS_DESC").ToString()
                cmbPrefCom.SelectedValue = dt.Rows(0)("CTC_CODE").ToString()
                ' Only a "P" lead with an id has its demographic fields locked. These are the same
                ' fields LoadPatient locks, except that the birth date is always locked here.
                If txtPatientID.Value.Trim() <> "" And cmbEnqFr.SelectedValue = "P" Then
                    txtAddress1.Disabled = True
                    txtAddress2.Disabled = True
                    txtAddress3.Disabled = True
                    txtAddress4.Disabled = True
                    txtRegion.Disabled = True
                    txtState.Disabled = True
                    txtPin.Disabled = True
                    txtMobile.Disabled = True
                    txtNationality.Disabled = True
                    txtRelation.Disabled = True
                    cmbGender.Enabled = False
                    cmbtitle.Enabled = False
                    txtFirstName.Disabled = True
                    txtAgeDays.Disabled = True
                    txtAgeMonths.Disabled = True
                    txtAgeYears.Disabled = True
                    txtDOB.Disabled = True
                    txtEmail.Disabled = True
                End If

            End If

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub
    ''' <summary>
    ''' Runs three checks in order: the number exists, the patient is not in the death register, and
    ''' the patient is not blocked (PTC_STOP = "Y"). Each failure shows its own warning, re-enables
    ''' the id box and returns False. An exception is logged and also gives False.
    ''' </summary>
    Private Function ValidationForPt() As Boolean
        Try
            Dim _RegBLL As New RegistrationBLL
            Dim result As String = _RegBLL.CheckValidOpNumber(txtPatientID.Value)

            ' The lookup reports "no such patient" as either "False" or "0", and both are
            ' rejected.
            If result = "False" Or result = "0" Then
                RunScript("ShowError('Warning','No such patient.');", True)
                txtPatientID.Focus()
                txtPatientID.Disabled = False
                Return False
            End If

            Dim deathdate As String = _RegBLL.CheckDeathOfPatient(txtPatientID.Value, 0)
            ' Any result other than "0" counts as a death-register entry.
            If deathdate <> "0" Then
                RunScript("ShowError('Warning','Already entered in death register. Cannot enter.');", True)
                txtPatientID.Disabled = False
                Return False
            End If

            Dim check As DataTable = _RegBLL.CheckBlockPatient(txtPatientID.Value)
            If check.Rows.Count > 0 Then
                If check.Rows(0)("PTC_STOP").ToString() = "Y" Then
                    RunScript("ShowError('Warning','The patient is blocked.');", True)
                    txtPatientID.Disabled = False
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped so that it runs on document ready; SavePage
    ''' passes False, so its messages run where the block is emitted. The last argument to
    ''' RegisterClientScriptBlock always adds the script tags. The key joins a timestamp with
    ''' Rnd(1500), the next value in VB's random sequence, so several messages in one request
    ''' register under different keys.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    ''' <summary>
    ''' An empty id leaves dt as a new, empty table, and nothing on the form changes. hfPatientID
    ''' keeps the converted number, but the lookup is passed the box's own text. The function
    ''' returns True whether or not a patient was found, and also after a logged exception.
    ''' </summary>
    Private Function LoadPatient(Optional ByVal mode As String = "") As Boolean
        Dim _PatientBll As New PatientBLL
        Dim _RegBLL As New RegistrationBLL

        Dim dt As New DataTable

        Try

            If txtPatientID.Value <> "" Then
                hfPatientID.Value = _PatientBll.PatientNumberConvert(txtPatientID.Value)
                dt = _RegBLL.GetPatientById(txtPatientID.Value, "", "", "")
            End If

            If dt.Rows.Count > 0 Then


                ' When FIRSTNAME is empty, the full PTC_PTNAME is shown instead. The title
                ' attribute shows the same text as a tooltip.
                If dt.Rows(0).Item("FIRSTNAME").ToString = "" Then

                    txtFirstName.Value = dt.Rows(0)("PTC_PTNAME").ToString
                    txtFirstName.Attributes.Add("title", dt.Rows(0)("PTC_PTNAME").ToString)
                Else
                    txtFirstName.Value = dt.Rows(0)("FIRSTNAME").ToString
                    txtFirstName.Attributes.Add("title", dt.Rows(0)("FIRSTNAME").ToString)
                End If
                ' Without a birth date, the stored age parts are used, and each null part becomes
                ' "00", and the date box is left open for the user to fill in. With a date, the
                ' client-side SetAge fills the age fields from it.
                If IsDBNull(dt.Rows(0)("PTD_DOB")) Then
                    txtAgeYears.Value = IIf(IsDBNull(dt.Rows(0)("PTN_YEARAGE")), "00", dt.Rows(0)("PTN_YEARAGE"))
                    txtAgeMonths.Value = IIf(IsDBNull(dt.Rows(0)("PTN_MONTHAGE")), "00", dt.Rows(0)("PTN_MONTHAGE"))
                    txtAgeDays.Value = IIf(IsDBNull(dt.Rows(0)("PTN_DAYAGE")), "00", dt.Rows(0)("PTN_DAYAGE"))
                Else
                    txtDOB.Value = _genfun.GetDateString(CDate(dt.Rows(0)("PTD_DOB")), "dd/MM/yyyy")
                    RunScript("SetAge('" & txtDOB.Value.Trim() & "');", True)



                End If
                ' Each nullable column becomes "" before it is assigned. The address title
                ' attributes let long lines be read on hover.
                txtAddress1.Value = IIf(IsDBNull(dt.Rows(0)("PTC_LOADD1")), "", dt.Rows(0)("PTC_LOADD1"))
                txtAddress1.Attributes.Add("title", IIf(IsDBNull(dt.Rows(0)("PTC_LOADD1")), "", dt.Rows(0)("PTC_LOADD1")))
                txtAddress2.Value = IIf(IsDBNull(dt.Rows(0)("PTC_LOADD2")), "", dt.Rows(0)("PTC_LOADD2"))
                txtAddress2.Attributes.Add("title", IIf(IsDBNull(dt.Rows(0)("PTC_LOADD2")), "", dt.Rows(0)("PTC_LOADD2")))
                txtAddress3.Value = IIf(IsDBNull(dt.Rows(0)("PTC_LOADD3")), "", dt.Rows(0)("PTC_LOADD3"))
                txtAddress3.Attributes.Add("title", IIf(IsDBNull(dt.Rows(0)("PTC_LOADD3")), "", dt.Rows(0)("PTC_LOADD3")))
                txtAddress4.Value = IIf(IsDBNull(dt.Rows(0)("PTC_LOADD4")), "", dt.Rows(0)("PTC_LOADD4"))
                txtAddress4.Attributes.Add("title", IIf(IsDBNull(dt.Rows(0)("PTC_LOADD4")), "", dt.Rows(0)("PTC_LOADD4")))
                txtRegion.Value = IIf(IsDBNull(dt.Rows(0)("REGION")), "", dt.Rows(0)("REGION"))
                hidRegion.Value = IIf(IsDBNull(dt.Rows(0)("REGIONCODE")), "", dt.Rows(0)("REGIONCODE"))
                txtState.Value = IIf(IsDBNull(dt.Rows(0)("ST_DESC")), "", dt.Rows(0)("ST_DESC"))
                hidState.Value = IIf(IsDBNull(dt.Rows(0)("st_code")), "", dt.Rows(0)("st_code"))
                txtPin.Value = IIf(IsDBNull(dt.Rows(0)("PTC_LOPIN")), "", dt.Rows(0)("PTC_LOPIN"))
                txtMobile.Value = IIf(IsDBNull(dt.Rows(0)("PTC_MOBILE")), "", dt.Rows(0)("PTC_MOBILE"))
                txtNationality.Value = IIf(IsDBNull(dt.Rows(0)("PTC_NATIONALITY")), "", dt.Rows(0)("PTC_NATIONALITY"))
                hidNationality.Value = IIf(IsDBNull(dt.Rows(0)("NATIONALCODE")), "", dt.Rows(0)("NATIONALCODE"))
                txtRelation.Value = IIf(IsDBNull(dt.Rows(0)("KINRELATION")), "", dt.Rows(0)("KINRELATION"))
                hidRelation.Value = IIf(IsDBNull(dt.Rows(0)("RELATIONCODE")), "", dt.Rows(0)("RELATIONCODE"))

                ' A null salutation or sex leaves the current selection as it was. A code that is
                ' not in the list throws and is logged.
                If Not IsDBNull(dt.Rows(0)("SalutationCode")) Then
                    cmbtitle.SelectedValue = dt.Rows(0)("SalutationCode")

                End If

                If Not IsDBNull(dt.Rows(0)("PTC_SEX")) Then
                    cmbGender.SelectedValue = dt.Rows(0)("PTC_SEX")

                End If


                ' ToString turns a DBNull e-mail into "".
                txtEmail.Value = dt.Rows(0)("PTC_EMAIL").ToString()

                ' After a patient is filled in, the demographic fields are locked so they show the
                ' registered record. The birth date stays editable only when the record has none.
                txtAddress1.Disabled = True
                txtAddress2.Disabled = True
                txtAddress3.Disabled = True
                txtAddress4.Disabled = True
                txtRegion.Disabled = True
                txtState.Disabled = True
                txtPin.Disabled = True
                txtMobile.Disabled = True
                txtNationality.Disabled = True
                txtRelation.Disabled = True
                cmbGender.Enabled = False
                cmbtitle.Enabled = False
                txtFirstName.Disabled = True
                txtAgeDays.Disabled = True
                txtAgeMonths.Disabled = True
                txtAgeYears.Disabled = True
                txtDOB.Disabled = Not IsDBNull(dt.Rows(0)("PTD_DOB"))
                txtEmail.Disabled = True


            End If

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Blanks and unlocks every entry field and resets the registration date from the server. It
    ''' leaves hidNationality, hidPrevSlno, chkWithPt and cmbEnqFr alone; SavePage resets the last
    ''' three itself after a save.
    ''' </summary>
    Private Sub ClearForm()
        txtAddress1.Value = String.Empty
        txtAddress2.Value = String.Empty
        txtAddress3.Value = String.Empty
        txtAddress4.Value = String.Empty
        txtRegion.Value = String.Empty
        txtState.Value = String.Empty
        txtPin.Value = String.Empty
        txtMobile.Value = String.Empty
        txtNationality.Value = String.Empty
        txtEmail.Value = String.Empty
        txtRelation.Value = String.Empty
        cmbGender.ClearSelection()
        cmbtitle.ClearSelection()
        txtFirstName.Value = String.Empty
        txtAgeDays.Value = String.Empty
        txtAgeMonths.Value = String.Empty
        txtAgeYears.Value = String.Empty
        txtDOB.Value = String.Empty
        txtAddress1.Disabled = False
        txtAddress2.Disabled = False
        txtAddress3.Disabled = False
        txtAddress4.Disabled = False
        txtRegion.Disabled = False
        txtState.Disabled = False
        txtPin.Disabled = False
        txtMobile.Disabled = False
        txtNationality.Disabled = False
        txtRelation.Disabled = False
        cmbGender.Enabled = True
        cmbtitle.Enabled = True
        txtFirstName.Disabled = False
        txtAgeDays.Disabled = False
        txtAgeMonths.Disabled = False
        txtAgeYears.Disabled = False
        txtDOB.Disabled = False
        txtEmail.Disabled = False
        txtSourceInfo.Value = String.Empty
        txtdescription.Value = String.Empty
        txtleadtitle.Value = String.Empty
        hidSourceInfo.Value = String.Empty
        hidRegion.Value = String.Empty
        hidRelation.Value = String.Empty
        hidState.Value = String.Empty
        ' The patient id is emptied as well, so a new "P" enquiry needs the id entered again.
        txtPatientID.Value = String.Empty

        cmbLeadType.ClearSelection()
        cmbPrefCom.ClearSelection()

        Dim _RefundBLL As New BillRefundBLL
        Dim serverDate As String = _RefundBLL.GetDate()
        Dim setDate As Date
        _genfun.ConvertToDate(serverDate, setDate, "dd/MM/yyyy")
        ' Formats with the invariant culture, so the date separator is always "/" whatever culture
        ' the server runs under.
        txtRegDate.Value = setDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        txtFollowupDate.Value = Nothing
    End Sub
    Public Function IsEmail(ByVal email As String) As Boolean
        ' A Static local in an instance method belongs to the instance, so the pattern is compiled
        ' once for each page object, which means once for each request.
        Static _emailRegex As New Regex("^[_a-z0-9-]+(\.[a-z0-9-]+)*@[a-z0-9-]+(\.[a-z0-9-]+)*(\.[a-z]{2,})$", RegexOptions.IgnoreCase)
        Return _emailRegex.IsMatch(email)
    End Function
    ''' <summary>
    ''' Checks the fields in a fixed order and returns False at the first failure, so the user sees
    ''' one warning at a time. Only when every check passes does it fill the DTO and call
    ''' SaveLeadStatus. It returns True only after a successful save.
    ''' </summary>
    Private Function SavePage() As Boolean
        Dim _leadBLL As New LeadManagementBLL
        Dim _leadDto As New LeadManagementDto

        Dim result As Boolean = False
        Try
            Dim _DateTime As DateTime
            'If With Pt Checked but not entered ptid 
            If chkWithPt.Checked = True Then
                ' This check applies to both enquiry types: a ticked box with an empty id is
                ' refused even for "O".
                If txtPatientID.Value.Trim() = "" Then
                    RunScript("ShowError('Warning','Patient Id cannot be blank');", False)
                    txtPatientID.Disabled = False
                    txtPatientID.Focus()
                    Return False
                End If
            End If
            ' A "P" enquiry needs both the ticked box and the id of a patient that ValidationForPt
            ' accepts.
            If cmbEnqFr.SelectedValue = "P" Then

                If chkWithPt.Checked = False Then
                    RunScript("ShowError('Warning','With Patient Id check Required');", False)
                    chkWithPt.Focus()
                    Return False
                ElseIf txtPatientID.Value.Trim() = "" Then
                    RunScript("ShowError('Warning','Patient Id cannot be blank');", False)
                    txtPatientID.Disabled = False
                    txtPatientID.Focus()
                    Return False
                ElseIf ValidationForPt() = False Then
                    Return False
                End If

            End If

            ' For any enquiry type other than "O", including "P", an empty name passes this check.
            If txtFirstName.Value.Trim() = "" And cmbEnqFr.SelectedValue = "O" Then
                RunScript("ShowError('Warning','First name cannot be blank');", False)
                txtFirstName.Focus()
                Return False
            End If

            _leadDto.PtFullName = txtFirstName.Value.ToUpper()
            _leadDto.LDC_FOR = cmbEnqFr.SelectedValue
            ' The id goes to PtNo for "P" and to refPtno otherwise, which matches the columns
            ' LoadLead reads.
            If txtPatientID.Value.Trim() <> "" Then
                If cmbEnqFr.SelectedValue = "P" Then
                    _leadDto.PtNo = txtPatientID.Value
                Else
                    _leadDto.refPtno = txtPatientID.Value
                End If

            End If
            _leadDto.SalutationCode = cmbtitle.SelectedValue

            ' Index 0 counts as "no gender chosen", whatever that first item is.
            If cmbGender.SelectedIndex = 0 Then
                RunScript("ShowError('Warning','Select gender');", False)
                cmbGender.Focus()
                Return False
            End If
            _leadDto.PtGender = cmbGender.SelectedValue

            If txtDOB.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Date of birth cannot be blank');", False)
                txtDOB.Focus()
                Return False
            End If
            ' A birth date that does not parse as dd/MM/yyyy is cleared so the user must retype
            ' it.
            If _genfun.ConvertToDate(txtDOB.Value, _DateTime, "dd/MM/yyyy") Then

                _leadDto.PtDOB = _DateTime

            Else
                RunScript("ShowError('Warning','Enter valid date of birth in dd/mm/yyyy format');", False)
                txtDOB.Value = ""
                txtDOB.Focus()
                Return False
            End If

            ' An empty year field becomes 0, while empty month and day fields leave the DTO's own
            ' defaults. CInt rounds a decimal text to even: "5.6" becomes 6 and "2.5" becomes 2.
            ' Non-numeric text throws, and the Catch logs it and returns False without a message.
            If txtAgeYears.Value <> "" Then
                _leadDto.YearAge = CInt(txtAgeYears.Value)
            Else
                _leadDto.YearAge = 0
            End If
            If txtAgeMonths.Value <> "" Then
                _leadDto.MonthAge = CInt(txtAgeMonths.Value)
            End If
            If txtAgeDays.Value <> "" Then
                _leadDto.DayAge = CInt(txtAgeDays.Value)
            End If
            _leadDto.PtMobile = txtMobile.Value
            _leadDto.PtAddress1 = txtAddress1.Value
            _leadDto.PtAddress2 = txtAddress2.Value
            _leadDto.PtAddress3 = txtAddress3.Value
            _leadDto.PtAddress4 = txtAddress4.Value
            ' An empty e-mail is accepted and PtEmail is left unset. A non-empty one must pass
            ' IsEmail.
            If txtEmail.Value.Trim() = "" Then
            ElseIf Not IsEmail(txtEmail.Value) Then
                RunScript("ShowError('Warning','Not a valid email id');", False)
                txtEmail.Focus()
                Return False

            Else
                _leadDto.PtEmail = txtEmail.Value
            End If

            ' "0" is the "--Select--" placeholder inserted in Page_Load.
            If cmbLeadType.SelectedValue = "0" Then
                RunScript("ShowError('Warning','Enter Lead Type');", False)
                cmbLeadType.Focus()
                Return False
            End If
            If cmbPrefCom.SelectedValue = "0" Then
                RunScript("ShowError('Warning','Enter Preffered Communication');", False)
                cmbPrefCom.Focus()
                Return False
            End If

            If txtleadtitle.Value = "" Then
                RunScript("ShowError('Warning','Enter Lead Title');", False)
                txtleadtitle.Focus()
                Return False
            End If

            If txtdescription.Value = "" Then
                RunScript("ShowError('Warning','Enter Lead Description');", False)
                txtdescription.Focus()
                Return False
            End If

            ' Only emptiness is checked here. A follow-up date that does not parse is rejected
            ' further down.
            If txtFollowupDate.Value = "" Then
                RunScript("ShowError('Warning','Enter Follow up date');", False)
                txtFollowupDate.Focus()
                Return False
            End If

            ' A typed nationality is sent with its hidden code. If the box is empty, the default
            ' nationality is fetched again and its code is looked up by name.
            If txtNationality.Value <> "" Then
                _leadDto.PtNationality = txtNationality.Value
                _leadDto.PtNationalityCode = hidNationality.Value
            Else
                Dim dtDefault As DataTable = New RegistrationBLL().GetPatientRegistrationDetails()

                txtNationality.Value = dtDefault.Rows(0)("OPC_NATION").ToString()

                If txtNationality.Value <> "" Then
                    _leadDto.PtNationality = dtDefault.Rows(0)("OPC_NATION").ToString()
                    Dim _natdata As DataTable = _SettingsBLL.GetNationality(_leadDto.PtNationality, "", "")
                    If _natdata.Rows.Count > 0 Then
                        _leadDto.PtNationalityCode = _natdata.Rows(0)("NC_CODE").ToString()
                        hidNationality.Value = _natdata.Rows(0)("NC_CODE").ToString()
                    End If
                End If
            End If


            ' This line sets the code from hidNationality whichever branch ran above, so the value
            ' sent is always the hidden field's.
            _leadDto.PtNationalityCode = hidNationality.Value
            _leadDto.PtRelationCode = hidRelation.Value
            _leadDto.PtRegionCode = hidRegion.Value
            _leadDto.SourceofInf = hidSourceInfo.Value
            _leadDto.Leadtype = cmbLeadType.SelectedValue
            _leadDto.PrefComm = cmbPrefCom.SelectedValue
            _leadDto.LeadTitle = txtleadtitle.Value
            _leadDto.LeadDesc = txtdescription.Value
            _leadDto.PtState = hidState.Value
            _leadDto.PtPinCode = txtPin.Value
            If _genfun.ConvertToDate(txtFollowupDate.Value, _DateTime, "dd/MM/yyyy") Then
                _leadDto.FollowUpDt = _DateTime
            Else
                RunScript("ShowError('Warning','Enter valid follow up date in dd/mm/yyyy format');", False)
                txtFollowupDate.Focus()
                Return False
            End If
            ' A registration date that does not parse leaves LDate unset, and no warning is shown.
            If _genfun.ConvertToDate(txtRegDate.Value, _DateTime, "dd/MM/yyyy") Then
                _leadDto.LDate = _DateTime
            End If
            ' hidPrevSlno is set only by LoadLead, so it is empty unless the lead was opened
            ' through ldcslno.
            If hidPrevSlno.Value <> "" Then
                _leadDto.LDCSLNO = hidPrevSlno.Value
            Else
                _leadDto.LDCSLNO = ""
            End If

            ' Convert.ToString gives "" for a missing session value, where ToString would throw.
            _leadDto.mhcode = Convert.ToString(Session("HoCode"))
            _leadDto.UserCode = Convert.ToString(Session("UserCode"))
            ' The financial year comes from the server's current date, not from the registration
            ' date on the form.
            _leadDto.FinYear = _SettingsBLL.GetFinancialYear(DateTime.Now.Date)
            result = _leadBLL.SaveLeadStatus(_leadDto)
            ' On success the form is reset for the next entry, which is a new lead. On failure
            ' SavePage returns False without showing a message of its own.
            If result Then
                _genfun.RunScript(Me, "ShowError('Info','Data saved successfully')", True)
                ClearForm()
                ' ClearForm does not touch these three controls. Clearing hidPrevSlno makes the
                ' next save go out with an empty LDCSLNO.
                hidPrevSlno.Value = String.Empty
                chkWithPt.Checked = False
                cmbEnqFr.ClearSelection()

            Else
                Return False
            End If

        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The Boolean result is not used; any warning has already been queued by SavePage.
    ''' </summary>
    Protected Sub btSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSave.ServerClick
        SavePage()
    End Sub
    ''' <summary>
    ''' Converts the typed number with PatientNumberConvert and writes it back. The patient is
    ''' checked only when the "with patient" box is ticked. This handler does not fill the form;
    ''' only cmbEnqFr_SelectedIndexChanged calls LoadPatient.
    ''' </summary>
    Protected Sub btPatientSearch_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btPatientSearch.ServerClick
        Try
            ' An id made only of spaces gets the "Enter Valid Patient ID" warning.
            If txtPatientID.Value.Trim().Length > 0 Then
                Dim _PatBll As New PatientBLL()
                txtPatientID.Value = _PatBll.PatientNumberConvert(txtPatientID.Value)
                'validate patient
                If chkWithPt.Checked = True Then


                    ' The conversion can return an empty value, which gets its own prompt.
                    If txtPatientID.Value <> "" Then

                        If ValidationForPt() = False Then
                            Exit Sub
                        End If
                        cmbEnqFr.Focus()
                        txtPatientID.Disabled = False


                    Else

                        RunScript("ShowError('Warning','Enter Patient ID');", True)
                        txtPatientID.Focus()
                        txtPatientID.Disabled = False

                    End If

                End If
            Else
                txtPatientID.Focus()
                RunScript("ShowError('Warning','Enter Valid Patient ID');", True)

            End If
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try


    End Sub
    ''' <summary>
    ''' For "P", the patient is loaded only when the box is ticked and an id is present.
    ''' ValidationForPt is not run here, so a blocked or deceased patient can still be shown, and is
    ''' refused when SavePage runs.
    ''' </summary>
    Protected Sub cmbEnqFr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEnqFr.SelectedIndexChanged
        If cmbEnqFr.SelectedValue = "P" Then
            If chkWithPt.Checked = False Then
                RunScript("ShowError('Warning','With Patient ID check Required');", True)
                txtPatientID.Focus()
                txtPatientID.Disabled = False
            Else
                If txtPatientID.Value.Trim() = "" Then
                    RunScript("ShowError('Warning','Enter Patient ID');", True)
                    txtPatientID.Focus()
                    txtPatientID.Disabled = False
                Else
                    LoadPatient()
                End If

            End If

        Else
            ' With any other type, the whole form is cleared, including the patient id, unless the
            ' box is ticked and the id is empty, in which case only a prompt is shown.
            If chkWithPt.Checked = True And txtPatientID.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Enter Patient ID');", True)
                txtPatientID.Focus()
                txtPatientID.Disabled = False
            Else
                ClearForm()
            End If
        End If

    End Sub
End Class
