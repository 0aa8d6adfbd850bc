' Renders a delete-confirmation page for CompanyBranch records inside a master page. It lists each
' selected record in a read-only grid and posts the record keys back in a form. The constructor
' builds the string resource and the file dependency list once and keeps them in shared fields.
' FrameworkInitialize attaches these to each page instance and builds a control tree whose
' "Content" template installs __RenderContent as the render delegate. At render time
' __RenderContent loads records through CompanyBranch_delete, writes hidden key fields, and writes
' one table row per record. The captions, attributes and values for each row come from
' CompanyBranch after each RenderRow call.
Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class CompanyBranchdelete
    Inherits Global.CompanyBranchdelete

    ''' <summary>
    ''' Set after the first constructor run, so later instances reuse the shared resource and
    ''' dependency list instead of building them again.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchdelete.aspx"
        ' Only the first instance reaches this block, and every later instance reuses the shared
        ' fields it fills.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(5) gives six slots, indices 0 through 5, one for each file path
            ' below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/CompanyBranchdelete.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/CompanyBranchdelete.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' This runs on every construction, not only on the first one.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' The content control draws itself by calling __RenderContent rather than through child
        ' controls.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' Writes a slice of the page's string resource, selected by offset and length, so the
        ' resource pointer must already have been set by FrameworkInitialize.
        Me.WriteUTF8ResourceString(__w, 16590, 574, True)
        __w.Write(vbCrLf & "CompanyBranch_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 17164, 350, True)
        ' The recordset has to be loaded before TotalRecs is checked and before the row loop reads
        ' from it.
        CompanyBranch_delete.Recordset = CompanyBranch_delete.LoadRecordset()
        ' When no records are counted, the recordset is closed and disposed if it exists, and
        ' Page_Terminate is handed the list page as its target.
        If CompanyBranch_delete.TotalRecs <= 0 Then
            If CompanyBranch_delete.Recordset IsNot Nothing Then
                CompanyBranch_delete.Recordset.Close()
                CompanyBranch_delete.Recordset.Dispose()
            End If
            CompanyBranch_delete.Page_Terminate("CompanyBranchlist.aspx")
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("Delete"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(CompanyBranch.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(CompanyBranch.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        CompanyBranch_delete.ShowPageHeader()
        CompanyBranch_delete.ShowMessage()
        ' The hidden t and a_delete fields tell the postback which table and action apply to the
        ' keys that follow.
        __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""CompanyBranch"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
        Dim key As Object
        Dim keyValue As String
        ' Each key becomes one hidden key_m field. A key held as a string array is joined with
        ' commas, so {"3","7"} is posted as "3,7", while a scalar key 12 is posted as "12". The
        ' value is HTML-encoded before it is written.
        For Each key In CompanyBranch_delete.RecKeys
            If IsArray(key) Then
                keyValue = String.Join(",", CType(key, String()))
            Else
                keyValue = Convert.ToString(key)
            End If
            __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
            __w.Write(Global.AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyValue))
            __w.Write(""" />" & vbCrLf)
        Next
        __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        __w.Write(CompanyBranch.TableCustomInnerHtml)
        __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.CompanyID.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.CountryID.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.CityID.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.Name_Unused.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.Show.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(CompanyBranch.Sort.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
        ' RecCnt counts the rows actually read and starts from zero on each render.
        CompanyBranch_delete.RecCnt = 0
        While CompanyBranch_delete.Recordset.Read()
            CompanyBranch_delete.RecCnt += 1
            ' Attributes are reset and RowType is set before LoadRowValues and RenderRow. This
            ' makes the attribute and value properties written below reflect only the current
            ' record.
            CompanyBranch.ResetAttrs()
            CompanyBranch.RowType = 1
            CompanyBranch_delete.LoadRowValues(CompanyBranch_delete.Recordset)
            CompanyBranch_delete.RenderRow()
            __w.Write(vbCrLf & vbTab & "<tr")
            __w.Write(CompanyBranch.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.CompanyID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranch.CompanyID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranch.CompanyID.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.CountryID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranch.CountryID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranch.CountryID.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.CityID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranch.CityID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranch.CityID.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.Name_Unused.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranch.Name_Unused.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranch.Name_Unused.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.Show.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' The checkbox is checked only when the value's string form is exactly "1". An integer
            ' 1 converts to "1" and is checked, but a Boolean True converts to "True" and is not.
            ' The box is disabled and resets the form on click, so it only shows the value.
            If Convert.ToString(CompanyBranch.Show.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(CompanyBranch.Show.ListViewValue)
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(CompanyBranch.Show.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranch.Sort.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranch.Sort.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranch.Sort.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End While
        ' The recordset is released only after the loop has read every row.
        CompanyBranch_delete.Recordset.Close()
        CompanyBranch_delete.Recordset.Dispose()
        __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
        ' The submit button caption is the DeleteBtn phrase passed through ew_BtnCaption.
        __w.Write(Global.AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' The page footer and a placeholder script block close the output after the form.
        CompanyBranch_delete.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As CompanyBranchdelete)
        ' The code page and master page are set before the content template is added, so the
        ' master page hosts the "Content" region.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template builder calls __BuildControlContent when the Content region is
        ' instantiated, and that call installs the render delegate.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Points the page at the shared string resource before the tree is built, so the
        ' WriteUTF8ResourceString calls in __RenderContent can read from it.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Attaches the shared dependency list built in the constructor to this page instance.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns the same fixed value for every instance.
        Return -1979293605
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes request processing straight to the base page.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
