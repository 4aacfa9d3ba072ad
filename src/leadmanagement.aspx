<%@ Page AutoEventWireup="false" CodeBehind="leadmanagement.aspx.vb" Inherits="Leadmanagement" %>
<!DOCTYPE html>
<html>
<head>
    <title>Lead management</title>
    <script src="node_modules/jquery/dist/jquery.min.js"></script>
    <script>
        // Shows a warning or a note from the server to the user.
        function ShowError(type, message) {
            alert(type + ': ' + message);
        }
        // Fills the age in years, months and days from a date of birth in dd/mm/yyyy.
        function SetAge(dob) {
            var parts = dob.split('/'), today = new Date();
            var years = today.getFullYear() - parts[2], months = today.getMonth() + 1 - parts[1], days = today.getDate() - parts[0];
            if (parts.length != 3 || isNaN(years + months + days)) return;
            if (days < 0) { months--; days += new Date(today.getFullYear(), today.getMonth(), 0).getDate(); }
            if (months < 0) { years--; months += 12; }
            $('#txtAgeYears').val(years);
            $('#txtAgeMonths').val(months);
            $('#txtAgeDays').val(days);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdateProgress ID="divLoadMessage" runat="server" AssociatedUpdatePanelID="UpdatePanel2">
            <ProgressTemplate>Loading...</ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <input type="hidden" id="hfmhcode" runat="server" />
                <input type="hidden" id="hfuserCode" runat="server" />
                <input type="hidden" id="hfPatientID" runat="server" />
                <input type="hidden" id="hidPrevSlno" runat="server" />
                <input type="hidden" id="hdnautodob" runat="server" />
                <input type="hidden" id="hdnRenRegdate" runat="server" />
                <input type="hidden" id="hdnFirstName" runat="server" />
                <input type="hidden" id="hdnAddress1" runat="server" />
                <input type="hidden" id="hdnMobileNoFormat" runat="server" />
                <table>
                    <tr>
                        <td runat="server" id="tdCheck"><asp:CheckBox ID="chkWithPt" runat="server" Text="With patient" /></td>
                        <td>Patient ID <input type="text" id="txtPatientID" runat="server" />
                            <input type="button" id="btPatientSearch" runat="server" value="Search" /></td>
                    </tr>
                    <tr>
                        <td>Enquiry for</td>
                        <td><asp:DropDownList ID="cmbEnqFr" runat="server" AutoPostBack="true">
                                <asp:ListItem Value="O">Others</asp:ListItem>
                                <asp:ListItem Value="P">Patient</asp:ListItem>
                            </asp:DropDownList>
                            <span id="lblRegDate" runat="server">Date</span> <input type="text" id="txtRegDate" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Name</td>
                        <td><asp:DropDownList ID="cmbtitle" runat="server" /> <input type="text" id="txtFirstName" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Gender</td>
                        <td><asp:DropDownList ID="cmbGender" runat="server">
                                <asp:ListItem Value="0">--Select--</asp:ListItem>
                                <asp:ListItem Value="M">Male</asp:ListItem>
                                <asp:ListItem Value="F">Female</asp:ListItem>
                            </asp:DropDownList>
                            <input type="button" id="btSex" runat="server" value="Sex" style="display: none" /></td>
                    </tr>
                    <tr>
                        <td>Date of birth</td>
                        <td><input type="text" id="txtDOB" runat="server" placeholder="dd/mm/yyyy" onchange="SetAge(this.value);" />
                            Age <input type="text" id="txtAgeYears" runat="server" size="3" /> y
                            <input type="text" id="txtAgeMonths" runat="server" size="3" /> m
                            <input type="text" id="txtAgeDays" runat="server" size="3" /> d</td>
                    </tr>
                    <tr>
                        <td>Address</td>
                        <td><input type="text" id="txtAddress1" runat="server" /> <input type="text" id="txtAddress2" runat="server" />
                            <input type="text" id="txtAddress3" runat="server" /> <input type="text" id="txtAddress4" runat="server" /></td>
                    </tr>
                    <tr id="trRegion" runat="server">
                        <td id="td1" runat="server" colspan="2">Region <input type="text" id="txtRegion" runat="server" /><input type="hidden" id="hidRegion" runat="server" />
                            Pin <input type="text" id="txtPin" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><span id="lblState" runat="server">State</span></td>
                        <td><input type="text" id="txtState" runat="server" /><input type="hidden" id="hidState" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Mobile</td>
                        <td><input type="text" id="txtMobile" runat="server" /> E-mail <input type="text" id="txtEmail" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Nationality</td>
                        <td><input type="text" id="txtNationality" runat="server" /><input type="hidden" id="hidNationality" runat="server" />
                            Relation <input type="text" id="txtRelation" runat="server" /><input type="hidden" id="hidRelation" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Lead type</td>
                        <td><asp:DropDownList ID="cmbLeadType" runat="server" />
                            Preferred communication <asp:DropDownList ID="cmbPrefCom" runat="server" /></td>
                    </tr>
                    <tr>
                        <td>Lead title</td>
                        <td><textarea id="txtleadtitle" runat="server"></textarea></td>
                    </tr>
                    <tr>
                        <td>Description</td>
                        <td><textarea id="txtdescription" runat="server"></textarea></td>
                    </tr>
                    <tr>
                        <td>Follow-up date</td>
                        <td><input type="text" id="txtFollowupDate" runat="server" placeholder="dd/mm/yyyy" />
                            Source of information <input type="text" id="txtSourceInfo" runat="server" /><input type="hidden" id="hidSourceInfo" runat="server" /></td>
                    </tr>
                </table>
                <input type="submit" id="btSave" runat="server" value="Save" />
                <input type="submit" id="btnRegClose" runat="server" value="Close" style="display: none" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
