<%@ Page Inherits="Obsalia_MailInLookup" %>
<%@ Register TagPrefix="uc" TagName="GenericPopup" Src="~/Controls/GenericPopup.ascx" %>
<%@ Register TagPrefix="uc" TagName="ValidateAddressPopup" Src="~/Controls/ValidateAddressPopup.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="Panel1" runat="server" DefaultButton="btnContinue">
<h1>Find your mail-in form</h1>
<p>Enter your name, ZIP and phone as you wrote them on the form, and sign up or sign in to link it to your account.</p>
<table>
<tr><td>First name</td><td>
    <asp:TextBox ID="txtfirstName" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtfirstName" ErrorMessage="Required" />
</td></tr>
<tr><td>Last name</td><td>
    <asp:TextBox ID="txtLastName" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtLastName" ErrorMessage="Required" />
</td></tr>
<tr><td>E-mail</td><td>
    <asp:TextBox ID="txtEmail" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="txtEmail" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="regEmail" runat="server" ControlToValidate="txtEmail" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Not an e-mail address" />
</td></tr>
<tr id="trEmailConfirm" runat="server"><td>Confirm e-mail</td><td>
    <asp:TextBox ID="txtConfirmEmail" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="txtConfirmEmail" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtConfirmEmail" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Not an e-mail address" />
    <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="txtConfirmEmail" ControlToCompare="txtEmail" ErrorMessage="The e-mail addresses differ" />
</td></tr>
<tr id="trEmailPasswword" runat="server"><td>Password</td><td>
    <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="txtPassword" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtPassword" ValidationExpression=".{6,}" ErrorMessage="At least 6 characters" />
</td></tr>
<tr id="trEmailNote" runat="server"><td></td><td>
    <asp:Label ID="Label2" runat="server" Text="Your e-mail address is your login name. If you have an account, enter its password." />
</td></tr>
<tr id="trQuestionAnswer" runat="server"><td>Security question</td><td>
    <asp:DropDownList ID="Question" runat="server">
<asp:ListItem Value="">Choose a question</asp:ListItem>
<asp:ListItem>What is your mother's maiden name?</asp:ListItem>
<asp:ListItem>What was the name of your first pet?</asp:ListItem>
<asp:ListItem>In what city were you born?</asp:ListItem>
</asp:DropDownList>
    <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="Question" ErrorMessage="Required" />
    <asp:TextBox ID="Answer" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator7" runat="server" ControlToValidate="Answer" ErrorMessage="Required" />
</td></tr>
<tr id="trAnswerNote" runat="server"><td></td><td>
    The answer lets us confirm who you are.
</td></tr>
<tr><td>Address</td><td>
    <asp:TextBox ID="txtAddress" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator8" runat="server" ControlToValidate="txtAddress" ErrorMessage="Required" />
</td></tr>
<tr><td>Apartment or suite</td><td>
    <asp:TextBox ID="txtAddress2" runat="server" />
</td></tr>
<tr><td>City</td><td>
    <asp:TextBox ID="txtCity" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="txtCity" ErrorMessage="Required" />
</td></tr>
<tr><td>State</td><td>
    <asp:DropDownList ID="ddlStates" runat="server">
<asp:ListItem Value="">State</asp:ListItem>
<asp:ListItem>AL</asp:ListItem><asp:ListItem>AK</asp:ListItem><asp:ListItem>AZ</asp:ListItem><asp:ListItem>AR</asp:ListItem><asp:ListItem>CA</asp:ListItem><asp:ListItem>CO</asp:ListItem>
<asp:ListItem>CT</asp:ListItem><asp:ListItem>DE</asp:ListItem><asp:ListItem>DC</asp:ListItem><asp:ListItem>FL</asp:ListItem><asp:ListItem>GA</asp:ListItem><asp:ListItem>HI</asp:ListItem>
<asp:ListItem>ID</asp:ListItem><asp:ListItem>IL</asp:ListItem><asp:ListItem>IN</asp:ListItem><asp:ListItem>IA</asp:ListItem><asp:ListItem>KS</asp:ListItem><asp:ListItem>KY</asp:ListItem>
<asp:ListItem>LA</asp:ListItem><asp:ListItem>ME</asp:ListItem><asp:ListItem>MD</asp:ListItem><asp:ListItem>MA</asp:ListItem><asp:ListItem>MI</asp:ListItem><asp:ListItem>MN</asp:ListItem>
<asp:ListItem>MS</asp:ListItem><asp:ListItem>MO</asp:ListItem><asp:ListItem>MT</asp:ListItem><asp:ListItem>NE</asp:ListItem><asp:ListItem>NV</asp:ListItem><asp:ListItem>NH</asp:ListItem>
<asp:ListItem>NJ</asp:ListItem><asp:ListItem>NM</asp:ListItem><asp:ListItem>NY</asp:ListItem><asp:ListItem>NC</asp:ListItem><asp:ListItem>ND</asp:ListItem><asp:ListItem>OH</asp:ListItem>
<asp:ListItem>OK</asp:ListItem><asp:ListItem>OR</asp:ListItem><asp:ListItem>PA</asp:ListItem><asp:ListItem>RI</asp:ListItem><asp:ListItem>SC</asp:ListItem><asp:ListItem>SD</asp:ListItem>
<asp:ListItem>TN</asp:ListItem><asp:ListItem>TX</asp:ListItem><asp:ListItem>UT</asp:ListItem><asp:ListItem>VT</asp:ListItem><asp:ListItem>VA</asp:ListItem><asp:ListItem>WA</asp:ListItem>
<asp:ListItem>WV</asp:ListItem><asp:ListItem>WI</asp:ListItem><asp:ListItem>WY</asp:ListItem>
</asp:DropDownList>
    <asp:RequiredFieldValidator ID="RequiredFieldValidator10" runat="server" ControlToValidate="ddlStates" ErrorMessage="Required" />
</td></tr>
<tr><td>ZIP</td><td>
    <asp:TextBox ID="txtZip" runat="server" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator11" runat="server" ControlToValidate="txtZip" ErrorMessage="Required" />
</td></tr>
<tr><td>Phone</td><td>
    <asp:TextBox ID="area" runat="server" MaxLength="3" Columns="3" />-<asp:TextBox ID="prefix" runat="server" MaxLength="3" Columns="3" />-<asp:TextBox ID="extension" runat="server" MaxLength="4" Columns="4" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator14" runat="server" ControlToValidate="area" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="area" ValidationExpression="\d{3}" ErrorMessage="3 digits" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator15" runat="server" ControlToValidate="prefix" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator5" runat="server" ControlToValidate="prefix" ValidationExpression="\d{3}" ErrorMessage="3 digits" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator16" runat="server" ControlToValidate="extension" ErrorMessage="Required" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator6" runat="server" ControlToValidate="extension" ValidationExpression="\d{4}" ErrorMessage="4 digits" />
</td></tr>
</table>
<asp:Button ID="btnContinue" runat="server" Text="Continue" />
</asp:Panel>
<uc:GenericPopup ID="ModalPopup" runat="server" />
<uc:ValidateAddressPopup ID="mpeAddrValidate" runat="server" />
</form>
</body>
</html>
