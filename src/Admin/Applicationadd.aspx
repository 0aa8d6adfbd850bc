<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="masterpage.master" Inherits="Applicationadd" CodeBehind="Applicationadd.aspx.vb" ClassName="Applicationadd" CodePage="65001" %>

<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="Server">
	<script type="text/javascript">
	
	// Create page object
	var Application_add = new ew_Page("Application_add");
	
	// page properties
	Application_add.PageID = "add"; // page ID
	Application_add.FormID = "fApplicationadd"; // form ID	
	var ewForm = new ew_Form("fApplicationadd");
		
	// validate form
	Application_add.ValidateForm = function(fobj) {
		fobj = fobj || this.Form;
		var infix = "";
		var elm;
		
		// Set up row object
		ewForm.SetupRowObj(infix);

		// Validate fields
		if (!this.ValidateRequired)
			return true; // ignore validation
		elm = fobj.elements["x" + infix + "_ApplicationName"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.ApplicationName.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Description"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.Description.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Logo"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.Logo.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_URLTitleAR"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.URLTitleAR.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_BrowserTitleAR"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.BrowserTitleAR.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_MetaKeywordAR"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.MetaKeywordAR.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_MetaDescriptionAR"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Application.MetaDescriptionAR.FldCaption) %>");

		// Fire Form_CustomValidate event
		if (!this.Form_CustomValidate(fobj))
			return false;
		return true;
	}
	
	// form custom validate
	Application_add.Form_CustomValidate = 
 		function(fobj) { // DO NOT CHANGE THIS LINE!
 		
			// Your custom validation code here, return false if invalid. 
 		return true;
 		}
 		
	// use JavaScript validation or not
	<% If EW_CLIENT_VALIDATE Then %>
Application_add.ValidateRequired = true; // uses JavaScript validation
<% End If %>
	</script>
<p class="ewTitle"><%= Language.Phrase("Add") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= Application.TableCaption%></p>
<p class="aspnetmaker"><a href="<%= Application.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<%  Application_add.ShowPageHeader()
    Application_add.ShowMessage()
%>
<form name="fApplicationadd" id="fApplicationadd" action="Applicationadd.aspx" method="post" enctype="multipart/form-data" onsubmit="return Application_add.ValidateForm(this);">
<p>
<input type="hidden" name="a_add" id="a_add" value="A">
<div class="ewGrid">
<table id="tbl_Applicationadd" class="ewTable ewTableSeparate">
<% If Application.ApplicationName.Visible Then %>
	<tr id="r_ApplicationName"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.ApplicationName.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.ApplicationName.CellAttributes %>><span id="el_ApplicationName">
<input type="text" name="x_ApplicationName" id="x_ApplicationName" size="85" maxlength="500" value="<%= Application.ApplicationName.EditValue %>"<%= Application.ApplicationName.EditAttributes %> />
</span><%= Application.ApplicationName.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.ApplicationName_EN.Visible Then %>
	<tr id="r_ApplicationName_EN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.ApplicationName_EN.FldCaption %></td>
		<td<%= Application.ApplicationName_EN.CellAttributes %>><span id="el_ApplicationName_EN">
<input type="text" name="x_ApplicationName_EN" id="x_ApplicationName_EN" size="85" maxlength="500" value="<%= Application.ApplicationName_EN.EditValue %>"<%= Application.ApplicationName_EN.EditAttributes %> />
</span><%= Application.ApplicationName_EN.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Description.Visible Then %>
	<tr id="r_Description"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Description.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.Description.CellAttributes %>><span id="el_Description">
<textarea name="x_Description" id="x_Description" cols="35" rows="4"<%= Application.Description.EditAttributes %>><%= Application.Description.EditValue %></textarea>
<script type="text/javascript">
<% If Not Application.Description.ReadOnly Then %>
ew_CreateEditor("fApplicationadd", "x_Description", 35, 4, false);
<% Else %>
new ew_ReadOnlyTextArea('x_Description', 35*_width_multiplier, 4*_height_multiplier);
<% End If%>
</script>
</span><%= Application.Description.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Description_EN.Visible Then %>
	<tr id="r_Description_EN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Description_EN.FldCaption %></td>
		<td<%= Application.Description_EN.CellAttributes %>><span id="el_Description_EN">
<textarea name="x_Description_EN" id="x_Description_EN" cols="35" rows="4"<%= Application.Description_EN.EditAttributes %>><%= Application.Description_EN.EditValue %></textarea>
<script type="text/javascript">
<% If Not Application.Description_EN.ReadOnly Then %>
ew_CreateEditor("fApplicationadd", "x_Description_EN", 35, 4, false);
<% Else %>
new ew_ReadOnlyTextArea('x_Description_EN', 35*_width_multiplier, 4*_height_multiplier);
<% End If%>
</script>
</span><%= Application.Description_EN.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Logo.Visible Then %>
	<tr id="r_Logo"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Logo.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.Logo.CellAttributes %>><span id="el_Logo">
<div id="old_x_Logo">
<% If ew_NotEmpty(Application.Logo.LinkAttributes) Then %>
<% If Not IsDBNull(Application.Logo.Upload.DbValue) Then %>
<a<%= Application.Logo.LinkAttributes%>><%= Application.Logo.EditValue %></a>
<% End If %>
<% Else %>
<% If Not IsDBNull(Application.Logo.Upload.DbValue) Then %>
<%= Application.Logo.EditValue %>
<% End If %>
<% End If %>
</div>
<div id="new_x_Logo">
<% If Not IsDBNull(Application.Logo.Upload.DbValue) Then %>
<label><input type="radio" name="a_Logo" id="a_Logo" value="1" checked="checked"><%= Language.Phrase("Keep") %></label>&nbsp;
<label><input type="radio" name="a_Logo" id="a_Logo" value="2" disabled="disabled"><%= Language.Phrase("Remove") %></label>&nbsp;
<label><input type="radio" name="a_Logo" id="a_Logo" value="3"><%= Language.Phrase("Replace") %></label><br />
<% Else %>
<input type="hidden" name="a_Logo" id="a_Logo" value="3">
<% End If %>
<%
	Application.Logo.EditAttrs("onchange") = "if (this.form.a_Logo[2]) this.form.a_Logo[2].checked=true;"
%>
<input type="file" name="x_Logo" id="x_Logo" size="30"<%= Application.Logo.EditAttributes %>>
</div>
</span><%= Application.Logo.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Show_About.Visible Then %>
	<tr id="r_Show_About"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Show_About.FldCaption %></td>
		<td<%= Application.Show_About.CellAttributes %>><span id="el_Show_About">
<% If ew_SameStr(Application.Show_About.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = "" %>
<input type="checkbox" name="x_Show_About" id="x_Show_About" value="1"<%= selwrk %><%= Application.Show_About.EditAttributes %> />
</span><%= Application.Show_About.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Show_Terms.Visible Then %>
	<tr id="r_Show_Terms"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Show_Terms.FldCaption %></td>
		<td<%= Application.Show_Terms.CellAttributes %>><span id="el_Show_Terms">
<% If ew_SameStr(Application.Show_Terms.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = "" %>
<input type="checkbox" name="x_Show_Terms" id="x_Show_Terms" value="1"<%= selwrk %><%= Application.Show_Terms.EditAttributes %> />
</span><%= Application.Show_Terms.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Show_FAQ.Visible Then %>
	<tr id="r_Show_FAQ"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Show_FAQ.FldCaption %></td>
		<td<%= Application.Show_FAQ.CellAttributes %>><span id="el_Show_FAQ">
<% If ew_SameStr(Application.Show_FAQ.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = "" %>
<input type="checkbox" name="x_Show_FAQ" id="x_Show_FAQ" value="1"<%= selwrk %><%= Application.Show_FAQ.EditAttributes %> />
</span><%= Application.Show_FAQ.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.Show_The_Travel_System_Website.Visible Then %>
	<tr id="r_Show_The_Travel_System_Website"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.Show_The_Travel_System_Website.FldCaption %></td>
		<td<%= Application.Show_The_Travel_System_Website.CellAttributes %>><span id="el_Show_The_Travel_System_Website">
<% If ew_SameStr(Application.Show_The_Travel_System_Website.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = "" %>
<input type="checkbox" name="x_Show_The_Travel_System_Website" id="x_Show_The_Travel_System_Website" value="1"<%= selwrk %><%= Application.Show_The_Travel_System_Website.EditAttributes %> />
</span><%= Application.Show_The_Travel_System_Website.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.URLTitleAR.Visible Then %>
	<tr id="r_URLTitleAR"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.URLTitleAR.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.URLTitleAR.CellAttributes %>><span id="el_URLTitleAR">
<input type="text" name="x_URLTitleAR" id="x_URLTitleAR" size="85" value="<%= Application.URLTitleAR.EditValue %>"<%= Application.URLTitleAR.EditAttributes %> />
</span><%= Application.URLTitleAR.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.URLTitleEN.Visible Then %>
	<tr id="r_URLTitleEN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.URLTitleEN.FldCaption %></td>
		<td<%= Application.URLTitleEN.CellAttributes %>><span id="el_URLTitleEN">
<input type="text" name="x_URLTitleEN" id="x_URLTitleEN" size="85" value="<%= Application.URLTitleEN.EditValue %>"<%= Application.URLTitleEN.EditAttributes %> />
</span><%= Application.URLTitleEN.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.BrowserTitleAR.Visible Then %>
	<tr id="r_BrowserTitleAR"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.BrowserTitleAR.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.BrowserTitleAR.CellAttributes %>><span id="el_BrowserTitleAR">
<input type="text" name="x_BrowserTitleAR" id="x_BrowserTitleAR" size="85" maxlength="600" value="<%= Application.BrowserTitleAR.EditValue %>"<%= Application.BrowserTitleAR.EditAttributes %> />
</span><%= Application.BrowserTitleAR.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.BrowserTitleEN.Visible Then %>
	<tr id="r_BrowserTitleEN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.BrowserTitleEN.FldCaption %></td>
		<td<%= Application.BrowserTitleEN.CellAttributes %>><span id="el_BrowserTitleEN">
<input type="text" name="x_BrowserTitleEN" id="x_BrowserTitleEN" size="85" maxlength="600" value="<%= Application.BrowserTitleEN.EditValue %>"<%= Application.BrowserTitleEN.EditAttributes %> />
</span><%= Application.BrowserTitleEN.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.MetaKeywordAR.Visible Then %>
	<tr id="r_MetaKeywordAR"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.MetaKeywordAR.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.MetaKeywordAR.CellAttributes %>><span id="el_MetaKeywordAR">
<input type="text" name="x_MetaKeywordAR" id="x_MetaKeywordAR" size="85" maxlength="1000" value="<%= Application.MetaKeywordAR.EditValue %>"<%= Application.MetaKeywordAR.EditAttributes %> />
</span><%= Application.MetaKeywordAR.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.MetaKeywordEN.Visible Then %>
	<tr id="r_MetaKeywordEN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.MetaKeywordEN.FldCaption %></td>
		<td<%= Application.MetaKeywordEN.CellAttributes %>><span id="el_MetaKeywordEN">
<input type="text" name="x_MetaKeywordEN" id="x_MetaKeywordEN" size="85" maxlength="1000" value="<%= Application.MetaKeywordEN.EditValue %>"<%= Application.MetaKeywordEN.EditAttributes %> />
</span><%= Application.MetaKeywordEN.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.MetaDescriptionAR.Visible Then %>
	<tr id="r_MetaDescriptionAR"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.MetaDescriptionAR.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Application.MetaDescriptionAR.CellAttributes %>><span id="el_MetaDescriptionAR">
<textarea name="x_MetaDescriptionAR" id="x_MetaDescriptionAR" cols="85" rows="5"<%= Application.MetaDescriptionAR.EditAttributes %>><%= Application.MetaDescriptionAR.EditValue %></textarea>
</span><%= Application.MetaDescriptionAR.CustomMsg %></td>
	</tr>
<% End If %>
<% If Application.MetaDescriptionEN.Visible Then %>
	<tr id="r_MetaDescriptionEN"<%= Application.RowAttributes %>>
		<td class="ewTableHeader"><%= Application.MetaDescriptionEN.FldCaption %></td>
		<td<%= Application.MetaDescriptionEN.CellAttributes %>><span id="el_MetaDescriptionEN">
<textarea name="x_MetaDescriptionEN" id="x_MetaDescriptionEN" cols="85" rows="5"<%= Application.MetaDescriptionEN.EditAttributes %>><%= Application.MetaDescriptionEN.EditValue %></textarea>
</span><%= Application.MetaDescriptionEN.CustomMsg %></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<% If Application.CurrentDetailTable = "ApplicationDetails" Then %>
<% If ApplicationDetails.DetailAdd Then %>
<br />
<%
	Dim sParmDetail As String
	sParmDetail = ApplicationDetails.DetailParms
	sParmDetail = sParmDetail & "&ApplicationID=" + ew_UrlEncode(ApplicationDetails.ApplicationID.CurrentValue)
	sParmDetail = sParmDetail & "&mastereventcancelled=" & IIf(Application.EventCancelled, "1", "0")
	Server.Execute("ApplicationDetailsgrid.aspx?" & sParmDetail)
%>
<br />
<% End If %>
<% End If %>
<% If Application.CurrentDetailTable = "ApplicationPhoto" Then %>
<% If ApplicationPhoto.DetailAdd Then %>
<br />
<%
	Dim sParmDetail As String
	sParmDetail = ApplicationPhoto.DetailParms
	sParmDetail = sParmDetail & "&ApplicationID=" + ew_UrlEncode(ApplicationPhoto.ApplicationID.CurrentValue)
	sParmDetail = sParmDetail & "&mastereventcancelled=" & IIf(Application.EventCancelled, "1", "0")
	Server.Execute("ApplicationPhotogrid.aspx?" & sParmDetail)
%>
<br />
<% End If %>
<% End If %>
<input type="submit" name="btnAction" id="btnAction" value="<%= ew_BtnCaption(Language.Phrase("AddBtn")) %>" />
</form>
<%
	Application_add.ShowPageFooter()
 %>
<script type="text/javascript">
<!--
//-->
</script>
</asp:Content>
