<%@ Page Language="vb" AutoEventWireup="false" Inherits="ApplicationDetailsgrid" CodeBehind="ApplicationDetailsgrid.aspx.vb" CodePage="65001" %>
<p class="aspnetmaker ewTitle"><%= ApplicationDetails.TableCaption %></p>
<table id="tbl_ApplicationDetailsgrid" class="ewTable ewTableSeparate">
	<tr class="ewTableHeader">
		<td><%= ApplicationDetails.Title.FldCaption %></td>
	</tr>
<% For i As Integer = 1 To ApplicationDetails_grid.RowCount %>
	<tr>
		<td><input type="text" name="x<%= i %>_Title" id="x<%= i %>_Title" size="30" maxlength="500" value="<%= ew_HtmlEncode(ApplicationDetails_grid.RowValues(i - 1)) %>" /></td>
	</tr>
<% Next %>
</table>
<input type="hidden" name="key_count" id="key_count" value="<%= ApplicationDetails_grid.RowCount %>" />
