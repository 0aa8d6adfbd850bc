<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="masterpage.master" Inherits="login" CodeBehind="login.aspx.vb" CodePage="65001" %>

<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="Server">
	<script type="text/javascript">

	// Create page object
	var login_page = new ew_Page("login_page");

	// validate form
	login_page.ValidateForm = function(fobj) {
		if (!this.ValidateRequired)
			return true; // ignore validation
		if (!ew_HasValue(fobj.username))
			return ew_OnError(this, fobj.username, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Language.Phrase("UserName")) %>");
		if (!ew_HasValue(fobj.password))
			return ew_OnError(this, fobj.password, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Language.Phrase("Password")) %>");
		return true;
	}

	// use JavaScript validation or not
	<% If EW_CLIENT_VALIDATE Then %>
login_page.ValidateRequired = true; // uses JavaScript validation
<% End If %>
	</script>
<p class="ewTitle"><%= Language.Phrase("Login") %></p>
<%  login_page.ShowMessage() %>
<form name="flogin" id="flogin" action="login.aspx" method="post" onsubmit="return login_page.ValidateForm(this);">
<table class="ewTable">
	<tr>
		<td class="ewTableHeader"><%= Language.Phrase("UserName") %></td>
		<td><input type="text" name="username" id="username" size="20" value="<%= ew_HtmlEncode(login_page.Username) %>" /></td>
	</tr>
	<tr>
		<td class="ewTableHeader"><%= Language.Phrase("Password") %></td>
		<td><input type="password" name="password" id="password" size="20" /></td>
	</tr>
	<tr>
		<td>&nbsp;</td>
		<td><label><input type="checkbox" name="rememberme" id="rememberme" value="1" /><%= Language.Phrase("RememberMe") %></label></td>
	</tr>
</table>
<input type="submit" name="btnSubmit" id="btnSubmit" value="<%= ew_BtnCaption(Language.Phrase("LoginBtn")) %>" />
</form>
</asp:Content>
