' Renders the "add" form for the CompanyAwardsDictionary table inside the master page's "Content"
' placeholder. The constructor sets the page path and, guarded by a shared flag, loads the page's
' string resource and file-dependency list once for all instances. FrameworkInitialize then points
' the page at that resource, builds the control tree (code page, master page, content template)
' and registers the dependencies. At render time a delegate writes the HTML: static chunks read
' from the resource, interleaved with client validation script, a heading, a back link and
' messages. It then writes one table row per visible field, followed by the submit button, the
' footer and a startup script block.
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CompanyAwardsDictionaryadd
        Inherits Global.CompanyAwardsDictionaryadd

        ''' <summary>
        ''' Shared across every instance, so the resource and dependency setup in the constructor
        ''' runs only for the first instance created in the application domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Filled once by the constructor and reused by every instance in FrameworkInitialize as
        ''' the base that resource offsets are read from.
        ''' </summary>
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Admin/CompanyAwardsDictionaryadd.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 5 gives six slots, indices 0 to 5, one per file below; adding
                ' a dependency means raising this bound.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/CompanyAwardsDictionaryadd.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/CompanyAwardsDictionaryadd.aspx.vb"
                ' The wrapped list is attached to each instance in FrameworkInitialize, so a
                ' change to any listed file (page, menu control, master page or their code) marks
                ' the page as out of date.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and is assigned on every construction, outside the
            ' one-time block.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' The content is produced by a render delegate rather than by child controls, so
            ' __RenderContent's output appears wherever the placeholder renders.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Writes a byte range of the UTF-8 resource. The chunk ends inside a JavaScript
            ' error-message string, so the encoded LanguageID caption completes a message of the
            ' same shape as the Title check written next.
            Me.WriteUTF8ResourceString(__w, 17514, 905, True)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyAwardsDictionary.LanguageID.FldCaption))
            ' Closes that message, then emits a required-value check on element "x" + infix +
            ' "_Title" whose error text ends with the Title caption. ew_JsEncode2 keeps captions
            ' valid inside the script string.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Title""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyAwardsDictionary.Title.FldCaption))
            Me.WriteUTF8ResourceString(__w, 18419, 1123, True)
            ' Turns on the client-side required-field checks emitted above for this form object.
            __w.Write(vbCrLf & "CompanyAwardsDictionary_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 19542, 479, True)
            ' Heading reads as the "Add" phrase, a non-breaking space, the table-type phrase and
            ' the table caption.
            __w.Write(Language.Phrase("Add"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(CompanyAwardsDictionary.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(CompanyAwardsDictionary.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Header and message output is requested at this point, between the back link and the
            ' form table.
            CompanyAwardsDictionary_add.ShowPageHeader()
            CompanyAwardsDictionary_add.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 20021, 471, True)
            If CompanyAwardsDictionary.AwardsID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_AwardsID""")
                __w.Write(CompanyAwardsDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyAwardsDictionary.AwardsID.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyAwardsDictionary.AwardsID.CellAttributes)
                __w.Write("><span id=""el_AwardsID"">" & vbCrLf)
                ' When AwardsID carries a session value, the field is fixed. The row shows the
                ' read-only ViewValue and a hidden input carrying the HTML-encoded CurrentValue,
                ' so x_AwardsID is still posted. Otherwise a select list is rendered.
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(CompanyAwardsDictionary.AwardsID.SessionValue) Then
                    __w.Write(vbCrLf & "<div")
                    __w.Write(CompanyAwardsDictionary.AwardsID.ViewAttributes)
                    __w.Write(">")
                    __w.Write(CompanyAwardsDictionary.AwardsID.ViewValue)
                    __w.Write("</div>" & vbCrLf & "<input type=""hidden"" id=""x_AwardsID"" name=""x_AwardsID"" value=""")
                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyAwardsDictionary.AwardsID.CurrentValue))
                    __w.Write(""">" & vbCrLf)
                Else
                    __w.Write(vbCrLf & "<select id=""x_AwardsID"" name=""x_AwardsID""")
                    __w.Write(CompanyAwardsDictionary.AwardsID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    ' emptywrk starts True and becomes False only if some option matches the
                    ' current value.
                    emptywrk = True
                    ' Options are written only when EditValue is an ArrayList; any other value
                    ' yields an empty select. Each entry is an OrderedDictionary whose index 0 is
                    ' the option value and index 1 is its display text.
                    If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyAwardsDictionary.AwardsID.EditValue) Then
                        alwrk = CType(CompanyAwardsDictionary.AwardsID.EditValue, ArrayList)
                        For i As Integer = 0 To alwrk.Count - 1
                            odwrk = CType(alwrk(i), OrderedDictionary)
                            ' Example: with CurrentValue "3" and entries ("1","Gold") and
                            ' ("3","Silver"), only the second option gets selected="selected" and
                            ' emptywrk ends False.
                            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), CompanyAwardsDictionary.AwardsID.CurrentValue) Then
                                selwrk = " selected=""selected"""
                                emptywrk = False
                            Else
                                selwrk = ""
                            End If
                            __w.Write(vbCrLf & "<option value=""")
                            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                            __w.Write("""")
                            __w.Write(selwrk)
                            __w.Write(">" & vbCrLf)
                            __w.Write(odwrk(1))
                            __w.Write(vbCrLf & "</option>" & vbCrLf)
                        Next
                    End If
                    __w.Write(vbCrLf & "</select>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</span>")
                __w.Write(CompanyAwardsDictionary.AwardsID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' LanguageID has no fixed-session mode: it always renders as a select built by the
            ' same option loop, and its caption is followed by the required-field indicator.
            If CompanyAwardsDictionary.LanguageID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
                __w.Write(CompanyAwardsDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyAwardsDictionary.LanguageID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyAwardsDictionary.LanguageID.CellAttributes)
                __w.Write("><span id=""el_LanguageID"">" & vbCrLf & "<select id=""x_LanguageID"" name=""x_LanguageID""")
                __w.Write(CompanyAwardsDictionary.LanguageID.EditAttributes)
                __w.Write(">" & vbCrLf)
                emptywrk = True
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyAwardsDictionary.LanguageID.EditValue) Then
                    alwrk = CType(CompanyAwardsDictionary.LanguageID.EditValue, ArrayList)
                    For i As Integer = 0 To alwrk.Count - 1
                        odwrk = CType(alwrk(i), OrderedDictionary)
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), CompanyAwardsDictionary.LanguageID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        __w.Write(vbCrLf & "<option value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(">" & vbCrLf)
                        __w.Write(odwrk(1))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(CompanyAwardsDictionary.LanguageID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Title is a required text input limited to 500 characters, with EditValue placed
            ' directly in its value attribute.
            If CompanyAwardsDictionary.Title.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title""")
                __w.Write(CompanyAwardsDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyAwardsDictionary.Title.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyAwardsDictionary.Title.CellAttributes)
                __w.Write("><span id=""el_Title"">" & vbCrLf & "<input type=""text"" name=""x_Title"" id=""x_Title"" size=""30"" maxlength=""500"" value=""")
                __w.Write(CompanyAwardsDictionary.Title.EditValue)
                __w.Write("""")
                __w.Write(CompanyAwardsDictionary.Title.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(CompanyAwardsDictionary.Title.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table and wrapper, then adds a single submit button named btnAction
            ' whose caption comes from the "AddBtn" phrase.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("AddBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Footer output is requested after the form closes and before the trailing startup
            ' script block.
            CompanyAwardsDictionary_add.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CompanyAwardsDictionaryadd)
            ' Code page 65001 is UTF-8, matching the UTF-8 resource chunks written during render.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the template for the master page's "Content" placeholder; its build method
            ' only attaches the render delegate.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Offsets given to WriteUTF8ResourceString are counted from position 0 of the shared
            ' resource set here.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Attaches the dependency list prepared once in the constructor to this instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -180999734
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Request handling is passed unchanged to the base page.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
