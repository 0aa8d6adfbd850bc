<%@ Page Language="vb" AutoEventWireup="false" Inherits="ApplicationPhotogrid" CodeBehind="ApplicationPhotogrid.aspx.vb" CodePage="65001" %>
<p class="aspnetmaker ewTitle"><%= ApplicationPhoto.TableCaption %></p>
<table id="tbl_ApplicationPhotogrid" class="ewTable ewTableSeparate">
	<tr class="ewTableHeader">
		<td><%= ApplicationPhoto.Photo.FldCaption %></td>
	</tr>
<% For i As Integer = 1 To ApplicationPhoto_grid.RowCount %>
	<tr>
		<td>
<% If ew_NotEmpty(ApplicationPhoto_grid.RowValues(i - 1)) Then %>
<a href="<%= ew_UploadPathEx(False, ApplicationPhoto.Photo.UploadPath) & ew_HtmlEncode(ApplicationPhoto_grid.RowValues(i - 1)) %>" target="_blank"><%= ew_HtmlEncode(ApplicationPhoto_grid.RowValues(i - 1)) %></a>
<input type="hidden" name="o<%= i %>_Photo" id="o<%= i %>_Photo" value="<%= ew_HtmlEncode(ApplicationPhoto_grid.RowValues(i - 1)) %>" />
<% End If %>
<input type="file" name="x<%= i %>_Photo" id="x<%= i %>_Photo" size="30" />
		</td>
	</tr>
<% Next %>
</table>
<input type="hidden" name="key_count" id="key_count" value="<%= ApplicationPhoto_grid.RowCount %>" />
