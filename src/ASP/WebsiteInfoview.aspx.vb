Namespace ASP
''' <summary>
''' Shows one table record as a read-only page. Each field gets its own table row, the header and
''' footer come from the inherited page, and links back to the list or to the edit page appear only
''' when nothing is being exported. The constructor sets up shared state once per class,
''' FrameworkInitialize builds the control tree, and the render delegate writes the markup when the
''' master page's content region is rendered.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class WebsiteInfoview
    Inherits Global.WebsiteInfoview

    ''' <summary>
    ''' Checked by every constructor and set to True only after the string resource and the
    ''' dependency list have been stored, so later instances reuse those shared values instead of
    ''' reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the page's static text once for all instances; the numeric offset and length pairs
    ''' passed to WriteUTF8ResourceString while rendering select slices of this resource.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped form of the six dependency paths, built once and attached to each instance in
    ''' FrameworkInitialize so that changes to any of those files affect the page.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' Fixes the page's application-relative path regardless of which path was used to reach
        ' the class, and it is set on every instance, not just the first.
        Me.AppRelativeVirtualPath = "~/Admin/WebsiteInfoview.aspx"
        ' Only the first instance fills the shared fields; every later constructor skips this
        ' block and only sets the path and the timeout.
        If Not WebsiteInfoview.__initialized Then
            WebsiteInfoview.__stringResource = Me.ReadStringResource()
            ' A VB array bound of 5 gives six slots, indices 0 through 5, one for each path below;
            ' adding a dependency means raising the bound as well.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/WebsiteInfoview.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/WebsiteInfoview.aspx.vb"
            WebsiteInfoview.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            WebsiteInfoview.__initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 allows a request about 347 days (30000000 /
        ' 86400) before it is timed out; it is reset on every instance.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' Replaces normal child rendering of the content control with __RenderContent, so all
        ' markup for this region comes from that method writing straight to the writer.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the region top to bottom: the optional client script, the title, the navigation
    ''' links, the header and message, one row per visible field, the footer, and finally the
    ''' optional startup script. Three branches test the same WebsiteInfo.Export value, so export
    ''' output omits the scripts and links but keeps the title and the data table.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write(vbCrLf)
        ' An empty Export value means an ordinary browser view; only then is client-side script
        ' emitted.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(WebsiteInfo.Export) Then
            ' The two numbers are an offset and a length into the shared string resource; they
            ' must stay in step with that resource or the wrong text will be written.
            Me.WriteUTF8ResourceString(__w, 4948, 544, True)
            ' Written between the two resource slices, so its place in the emitted output is fixed
            ' by this order of calls.
            __w.Write(vbCrLf & "WebsiteInfo_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 5492, 342, True)
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("View"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(WebsiteInfo.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        ' The result of this call is not passed to __w; its output depends entirely on how Render
        ' writes.
        WebsiteInfo_view.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' The back link and the edit link are skipped during export, so exported output holds only
        ' data and headings.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(WebsiteInfo.Export) Then
            __w.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            __w.Write(WebsiteInfo_view.ListUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("BackToList"))
            __w.Write("</a>&nbsp;" & vbCrLf)
            ' The edit link shows only when the current user's rights allow editing; the back link
            ' shows regardless of those rights.
            If Security.CanEdit Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(WebsiteInfo_view.EditUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageEditLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        ' Written whether or not the link paragraph above was opened.
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' Header and message are produced by the page object between the links and the data table,
        ' so they always appear above the rows.
        WebsiteInfo_view.ShowPageHeader()
        WebsiteInfo_view.ShowMessage()
        ' Opens an outer grid table, a panel div and an inner data table; all three are closed in
        ' reverse order after the last field row.
        __w.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Every field follows the same pattern. A row is written only if the field is Visible, its
        ' id is "r_" plus the field name, the caption goes in a header cell, and the value goes in
        ' a div carrying the field's view attributes. Rows appear in the order of these blocks, so
        ' reordering fields means moving whole blocks.
        If WebsiteInfo.WebsiteName_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_WebsiteName_AR""")
            ' The same RowAttributes value is written into every row, so all rows share whatever
            ' attributes it holds at render time.
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.WebsiteName_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.WebsiteName_AR.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.WebsiteName_AR.ViewAttributes)
            __w.Write(">")
            ' ViewValue is the display form of the field, prepared before rendering; this method
            ' only writes it and does not format it.
            __w.Write(WebsiteInfo.WebsiteName_AR.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.WebsiteName_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_WebsiteName_EN""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.WebsiteName_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.WebsiteName_EN.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.WebsiteName_EN.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.WebsiteName_EN.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The address rows follow the same Visible-gated pattern; hiding a field removes its
        ' entire row, caption included, not just the value.
        If WebsiteInfo.AddressAR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AddressAR""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AddressAR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AddressAR.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.AddressAR.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AddressAR.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.AddressEN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AddressEN""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AddressEN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AddressEN.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.AddressEN.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AddressEN.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Hotline.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Hotline""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Hotline.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Hotline.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Hotline.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Hotline.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Mobile.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Mobile""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Mobile.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Mobile.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Mobile.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Mobile.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Phone.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Phone""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Phone.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Phone.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Phone.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Phone.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The logo row differs from the others: it has no view-attribute div, and its content
        ' depends on both the link attributes and whether an upload value is stored.
        If WebsiteInfo.Logo.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Logo""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Logo.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Logo.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' A non-empty LinkAttributes value makes the logo's display value clickable; otherwise
            ' the display value is written bare.
            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(WebsiteInfo.Logo.LinkAttributes) Then
                ' In both branches a DBNull upload value writes nothing, so a record without a
                ' logo still gets its row and caption but an empty cell.
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<a")
                    __w.Write(WebsiteInfo.Logo.LinkAttributes)
                    __w.Write(">")
                    __w.Write(WebsiteInfo.Logo.ViewValue)
                    __w.Write("</a>" & vbCrLf)
                End If
            Else
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    __w.Write(WebsiteInfo.Logo.ViewValue)
                    __w.Write(vbCrLf)
                End If
            End If
            ' Closes the logo cell and row on every path through the branches above, keeping the
            ' table well-formed even when nothing was written inside the cell.
            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Domain.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Domain""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Domain.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Domain.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Domain.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Domain.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.BCC_Emails.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BCC_Emails""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.BCC_Emails.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.BCC_Emails.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.BCC_Emails.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.BCC_Emails.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Sender_Email.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sender_Email""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Sender_Email.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Sender_Email.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Sender_Email.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Sender_Email.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.AboutMailEn.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AboutMailEn""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AboutMailEn.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AboutMailEn.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.AboutMailEn.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AboutMailEn.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.AboutMailAr.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AboutMailAr""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.AboutMailAr.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.AboutMailAr.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.AboutMailAr.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.AboutMailAr.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Map.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Map""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Map.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Map.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Map.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Map.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.FacebookBlugen.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_FacebookBlugen""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.FacebookBlugen.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.FacebookBlugen.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.FacebookBlugen.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.FacebookBlugen.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The add and edit user and date fields use the same row pattern and can each be hidden on
        ' their own through Visible.
        If WebsiteInfo.UserID_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.UserID_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.UserID_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.UserID_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Date_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Date_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Date_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Date_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.UserID_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.UserID_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.UserID_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.UserID_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If WebsiteInfo.Date_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
            __w.Write(WebsiteInfo.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(WebsiteInfo.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(WebsiteInfo.Date_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(WebsiteInfo.Date_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(WebsiteInfo.Date_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the inner table, the panel div and the outer grid cell, row and table opened
        ' before the first field row.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' The footer comes after the data table and before the optional startup script.
        WebsiteInfo_view.ShowPageFooter()
        ' The startup script block holds only commented-out placeholder lines and is emitted only
        ' in ordinary view, never during export.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(WebsiteInfo.Export) Then
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As WebsiteInfoview)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        ' Called after CodePage has been set, so culture setup runs with the UTF-8 code page
        ' already in place.
        Me.InitializeCulture()
        ' The name "Content" must match a content placeholder in the master page; otherwise this
        ' template has nowhere to render.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' A lone line break is the only literal child added directly to the page, since all other
        ' markup comes from the content template.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Points this instance at the shared resource filled in by the first constructor, starting
        ' at offset 0, which the render offsets are counted from.
        Me.SetStringResourcePointer(WebsiteInfoview.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(WebsiteInfoview.__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1773768001
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
