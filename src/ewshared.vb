'
' Base class of every page: request-scoped objects, the ew_* helpers and the classes that the
' page objects and table objects are built on.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState ' every page keeps its state in the session

    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"
    Public Const EW_CLIENT_VALIDATE As Boolean = True

    ' File types that may be uploaded (setting UploadAllowedFileExt, a comma-separated list)
    Public Shared ReadOnly Property EW_UPLOAD_ALLOWED_FILE_EXT() As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("UploadAllowedFileExt")
        End Get
    End Property

    ' Upload folder, relative to the site root (setting UploadDestPath)
    Public Shared ReadOnly Property EW_UPLOAD_DEST_PATH() As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("UploadDestPath")
        End Get
    End Property

    ' Table objects of the page (Application shadows Page.Application)
    Public Shadows Property Application As cApplication
    Public Property ApplicationDetails As cApplicationDetails
    Public Property ApplicationPhoto As cApplicationPhoto
    Public Property ApplicationDetails_grid As cApplicationDetails_grid
    Public Property ApplicationPhoto_grid As cApplicationPhoto_grid
    Public Property Users As cUsers
    Public Property WebsiteInfo As cWebsiteInfo
    Public Property CompanyBranch As cCompanyBranch
    Public Property CompanyAwardsDictionary As cCompanyAwardsDictionary

    ' Work variables of the markup that renders selection lists
    Public emptywrk As Boolean
    Public selwrk As String
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary

    ' Per-request objects live in HttpContext.Current.Items, requests run in parallel
    Private Shared Function RequestItem(ByVal name As String) As Object
        Return HttpContext.Current.Items("EW_" & name)
    End Function

    Private Shared Sub SetRequestItem(ByVal name As String, ByVal value As Object)
        HttpContext.Current.Items("EW_" & name) = value
    End Sub

    Public Shared Property Language() As cLanguage
        Get
            Return CType(RequestItem("Language"), cLanguage)
        End Get
        Set(ByVal value As cLanguage)
            SetRequestItem("Language", value)
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return CType(RequestItem("Security"), cAdvancedSecurity)
        End Get
        Set(ByVal value As cAdvancedSecurity)
            SetRequestItem("Security", value)
        End Set
    End Property

    Public Shared Property Conn() As cConnection
        Get
            Return CType(RequestItem("Conn"), cConnection)
        End Get
        Set(ByVal value As cConnection)
            SetRequestItem("Conn", value)
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return CType(RequestItem("ObjForm"), cFormObj)
        End Get
        Set(ByVal value As cFormObj)
            SetRequestItem("ObjForm", value)
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return CType(RequestItem("CurrentPage"), AspNetMakerPage)
        End Get
        Set(ByVal value As AspNetMakerPage)
            SetRequestItem("CurrentPage", value)
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return CType(RequestItem("CurrentTable"), cTable)
        End Get
        Set(ByVal value As cTable)
            SetRequestItem("CurrentTable", value)
        End Set
    End Property

    Public Shared Property gsFormError() As String
        Get
            Return Convert.ToString(RequestItem("gsFormError"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("gsFormError", value)
        End Set
    End Property

    Public Shared Property gsExport() As String
        Get
            Return Convert.ToString(RequestItem("gsExport"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("gsExport", value)
        End Set
    End Property

    Public Shared Property gsExportFile() As String
        Get
            Return Convert.ToString(RequestItem("gsExportFile"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("gsExportFile", value)
        End Set
    End Property

    ' User ID of the signed-in user
    Public Shared Function CurrentUserID() As Object
        Return ew_Session(EW_PROJECT_NAME & "_Status_UserID")
    End Function

    '
    ' Helpers
    '
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    Public Shared Function ew_Get(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.QueryString(name))
    End Function

    Public Shared Function ew_Post(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.Form(name))
    End Function

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        HttpContext.Current.Response.End()
    End Sub

    ' Append a message, one per line
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        If ew_Empty(msgtoadd) Then Return
        If ew_NotEmpty(msg) Then msg &= "<br />"
        msg &= msgtoadd
    End Sub

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ' Caption of a submit button
    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return ew_HtmlEncode(caption)
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' Encode a value for a JavaScript string in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' Values compared as text
    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return Convert.ToString(v1).Trim() = Convert.ToString(v2).Trim()
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim s As String = Convert.ToString(value).ToLowerInvariant()
        Return s = "1" OrElse s = "true" OrElse s = "y" OrElse s = "yes"
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Try
            Return Convert.ToInt32(value)
        Catch
            Return 0
        End Try
    End Function

    ' Format 11: date and time, "yyyy/MM/dd HH:mm:ss"
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As String
        If ew_Empty(value) OrElse Not IsDate(value) Then Return Convert.ToString(value)
        Dim dt As DateTime = Convert.ToDateTime(value)
        Select Case namedFormat
            Case 11
                Return dt.ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
            Case Else
                Return dt.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
        End Select
    End Function

    ' Read text written by ew_FormatDateTime back into a date value
    Public Shared Function ew_UnFormatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As Object
        Dim dt As DateTime
        If DateTime.TryParseExact(Convert.ToString(value).Trim(), New String() {"yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd"}, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dt) Then Return dt
        Return value
    End Function

    ' Page file name of the current request
    Public Shared Function ew_CurrentPage() As String
        Return ew_GetPageName(HttpContext.Current.Request.Path)
    End Function

    Public Shared Function ew_GetPageName(ByVal url As String) As String
        If ew_Empty(url) Then Return ""
        If url.Contains("?") Then url = url.Substring(0, url.IndexOf("?"c))
        Return url.Substring(url.LastIndexOf("/"c) + 1)
    End Function

    ' Current URL with query string
    Public Shared Function ew_CurrentUrl() As String
        Return HttpContext.Current.Request.RawUrl
    End Function

    ' Full URL of a site-relative or page-relative URL
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        If ew_Empty(url) OrElse url.Contains("://") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).AbsoluteUri
    End Function

    ' Upload folder, as a URL relative to the pages or as a physical path
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal path As String) As String
        Dim sPath As String = VirtualPathUtility.AppendTrailingSlash("~/" & path.Replace("\", "/").TrimStart("/"c))
        If physical Then Return HttpContext.Current.Server.MapPath(sPath)
        Return VirtualPathUtility.ToAbsolute(sPath)
    End Function

    ' True for no file or a file of an allowed type
    Public Shared Function ew_CheckFileType(ByVal fileName As String) As Boolean
        If ew_Empty(fileName) Then Return True
        Dim sExt As String = Path.GetExtension(fileName).TrimStart("."c).ToLowerInvariant()
        Return Array.IndexOf(EW_UPLOAD_ALLOWED_FILE_EXT.ToLowerInvariant().Split(","c), sExt) >= 0
    End Function

    ' A file name in the folder that no file has yet: name.ext, else name(1).ext, name(2).ext, ...
    Public Shared Function ew_UploadFileNameEx(ByVal folder As String, ByVal fileName As String) As String
        Dim sName As String = Path.GetFileNameWithoutExtension(fileName), sExt As String = Path.GetExtension(fileName)
        Dim sNewName As String = fileName
        Dim i As Integer = 0
        While File.Exists(Path.Combine(folder, sNewName))
            i += 1
            sNewName = sName & "(" & i & ")" & sExt
        End While
        Return sNewName
    End Function

    Public Shared Sub ew_DeleteFile(ByVal filePath As String)
        If File.Exists(filePath) Then File.Delete(filePath)
    End Sub

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    ' Record key as JSON for an HTML attribute
    Public Shared Function ew_ArrayToJsonAttr(ByVal ht As Hashtable) As String
        Dim parts As New List(Of String)
        For Each key As Object In ht.Keys
            parts.Add("'" & ew_JsEncode2(key).Replace("'", "\'") & "':'" & ew_JsEncode2(ht(key)).Replace("'", "\'") & "'")
        Next
        Return ew_HtmlEncode("{" & String.Join(",", parts) & "}")
    End Function

    ' Temporary images are only made by the PDF export, which is not part of this site
    Public Shared Sub ew_DeleteTmpImages()
    End Sub

    ' Response headers: no caching, charset and, for an export, the file to download
    Public Shared Sub ew_Header(ByVal cache As Boolean, Optional ByVal charset As String = "utf-8")
        Dim Response As HttpResponse = HttpContext.Current.Response
        If Not cache Then
            Response.Cache.SetCacheability(HttpCacheability.NoCache)
            Response.Cache.SetNoStore()
        End If
        Response.Charset = charset
        Select Case gsExport
            Case "excel"
                Response.ContentType = "application/vnd.ms-excel"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & ".xls")
            Case "word"
                Response.ContentType = "application/vnd.ms-word"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & ".doc")
            Case "html"
                Response.ContentType = "text/html"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & ".html")
        End Select
    End Sub

    '
    ' Base of the page objects
    '
    Public Class AspNetMakerPage
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
    End Class

    '
    ' Base of the grid page objects that add detail rows inside a master's add form: the rows
    ' are posted as x1_<field>, x2_<field>, ... with their number in key_count
    '
    Public MustInherit Class AspNetMakerGridPage
        Inherits AspNetMakerPage
        Implements IDisposable

        Public Const BlankRows As Integer = 3
        Public RowCount As Integer
        Public RowValues As New ArrayList() ' value of the grid's field in each row
        Protected m_Field As cField ' the field of the grid
        Protected m_KeyField As cField ' the detail key, ApplicationID

        ' Rows to show: the posted ones again after the master's add failed, the source record's
        ' for a copy, else blank rows
        Public Sub LoadRows()
            If ew_Get("mastereventcancelled") = "1" Then
                RowCount = ew_ConvertToInt(ew_Post("key_count"))
                For i As Integer = 1 To RowCount
                    RowValues.Add(ew_Post(PostedName(i)))
                Next
            ElseIf ew_Get("mode") = "copy" Then
                Try
                    Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [" & m_Field.FldName & "] FROM [dbo].[" & m_TableName & "] WHERE [" & m_KeyField.FldName & "] = @Key ORDER BY [" & m_TableName & "ID]", New SqlParameter("@Key", ew_ConvertToInt(ew_Get(m_KeyField.FldName))))
                    While dr.Read()
                        RowValues.Add(dr(0))
                    End While
                Finally
                    Conn.CloseTempDataReader()
                End Try
                RowCount = RowValues.Count
            Else
                RowCount = BlankRows
                For i As Integer = 1 To RowCount
                    RowValues.Add("")
                Next
            End If
        End Sub

        ' Form name of the value a row is shown with again
        Protected MustOverride Function PostedName(ByVal i As Integer) As String

        ' Value of the current row of the posted grid (ObjForm.Index), Nothing for a blank row
        Protected MustOverride Function RowValue(ByVal i As Integer) As Object

        ' Faults of the current row of the posted grid, added to gsFormError
        Protected Overridable Sub ValidateRow(ByVal i As Integer)
        End Sub

        Public Sub ValidateGridForm()
            For i As Integer = 1 To ew_ConvertToInt(ew_Post("key_count"))
                ObjForm.Index = i
                ValidateRow(i)
            Next
            ObjForm.Index = -1
        End Sub

        ' Insert the filled rows under the master key; False on the first failure
        Public Function GridInsert() As Boolean
            Try
                For i As Integer = 1 To ew_ConvertToInt(ew_Post("key_count"))
                    ObjForm.Index = i
                    Dim value As Object = RowValue(i)
                    If value IsNot Nothing Then
                        Dim rs As New OrderedDictionary()
                        rs(m_KeyField.FldName) = m_KeyField.SessionValue
                        rs(m_Field.FldName) = value
                        m_Table.Insert(rs)
                    End If
                Next
            Catch e As SqlException
                Dim sMsg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Failure_Message"))
                ew_AddMessage(sMsg, e.Errors(0).Message)
                ew_Session(EW_PROJECT_NAME & "_Failure_Message") = sMsg
                Return False
            Finally
                ObjForm.Index = -1
            End Try
            Return True
        End Function

        ' The tables and the connection belong to the master's page
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    '
    ' Attributes of a row, cell, link or input, written as HTML
    '
    Public Shared Function ew_AttributesToHtml(ByVal attrs As OrderedDictionary, ByVal customAttrs As String) As String
        Dim sAtt As String = ""
        For Each de As DictionaryEntry In attrs
            If ew_NotEmpty(de.Value) Then sAtt &= " " & Convert.ToString(de.Key) & "=""" & ew_HtmlEncode(de.Value) & """"
        Next
        If ew_NotEmpty(customAttrs) Then sAtt &= " " & customAttrs
        Return sAtt
    End Function

    '
    ' Table
    '
    Public Class cTable
        Public TableVar As String
        Public TableName As String
        Public UseTokenInUrl As Boolean = False
        Public RowType As Integer ' 1 = view, 2 = add
        Public CurrentAction As String = ""
        Public CurrentFilter As String = ""
        Public Export As String = ""
        Public TableCustomInnerHtml As String = ""
        Public RowAttrs As New OrderedDictionary
        Public Fields As New OrderedDictionary
        Protected m_Page As AspNetMakerPage

        Public Sub New(ByVal page As AspNetMakerPage, ByVal tblVar As String, ByVal tblName As String)
            m_Page = page
            TableVar = tblVar
            TableName = tblName
        End Sub

        ' SQL of the table with the current filter
        Public Overridable ReadOnly Property SQL() As String
            Get
                Dim sSql As String = "SELECT * FROM [dbo].[" & TableName & "]"
                If CurrentFilter <> "" Then sSql &= " WHERE " & CurrentFilter
                Return sSql
            End Get
        End Property

        ' Add a field to the table
        Protected Function NewField(ByVal fldName As String) As cField
            Dim fld As New cField(TableVar, fldName)
            Fields.Add(fldName, fld)
            Return fld
        End Function

        Public ReadOnly Property TableCaption() As String
            Get
                Return Language.TablePhrase(TableVar, TableVar)
            End Get
        End Property

        Public ReadOnly Property RowAttributes() As String
            Get
                Return ew_AttributesToHtml(RowAttrs, "")
            End Get
        End Property

        Public Sub ResetAttrs()
            RowAttrs.Clear()
            For Each fld As cField In Fields.Values
                fld.ResetAttrs()
            Next
        End Sub

        ' Set the title attribute of the inputs from the language file
        Public Sub SetupFieldTitles()
            For Each fld As cField In Fields.Values
                Dim sTitle As String = Language.FieldPhrase(TableVar, fld.FldName, "FldTitle", "")
                If sTitle <> "" Then fld.EditAttrs("title") = sTitle
            Next
        End Sub

        ' Values kept in the session for this table
        Protected Property TableSession(ByVal name As String) As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name)
            End Get
            Set(ByVal value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name) = value
            End Set
        End Property

        Public Property StartRecordNumber() As Integer
            Get
                Return ew_ConvertToInt(TableSession("start"))
            End Get
            Set(ByVal value As Integer)
                TableSession("start") = value
            End Set
        End Property

        ' URL to go back to, the list page unless another page set it
        Public Property ReturnUrl() As String
            Get
                If ew_NotEmpty(TableSession("return")) Then Return Convert.ToString(TableSession("return"))
                Return TableVar & "list.aspx"
            End Get
            Set(ByVal value As String)
                TableSession("return") = value
            End Set
        End Property

        ' Master table of a detail table
        Public Property CurrentMasterTable() As String
            Get
                Return Convert.ToString(TableSession("MasterTable"))
            End Get
            Set(ByVal value As String)
                TableSession("MasterTable") = value
            End Set
        End Property

        ' Record key kept in the session between requests
        Public Sub SetKey(ByVal fld As String, ByVal value As Object)
            TableSession("key_" & fld) = value
        End Sub

        Public Function GetKey(ByVal fld As String) As Object
            Return TableSession("key_" & fld)
        End Function

        ' Insert a row: column name / value pairs, as parameters
        Public Sub Insert(ByVal rs As OrderedDictionary)
            Dim names As New List(Of String), values As New List(Of String), params As New List(Of SqlParameter)
            For Each de As DictionaryEntry In rs
                names.Add("[" & Convert.ToString(de.Key) & "]")
                values.Add("@" & Convert.ToString(de.Key))
                params.Add(New SqlParameter("@" & Convert.ToString(de.Key), If(de.Value, DBNull.Value)))
            Next
            Conn.Execute("INSERT INTO [dbo].[" & TableName & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", values) & ")", params.ToArray())
        End Sub

        Public Property ExportReturnUrl() As String
            Get
                Return Convert.ToString(TableSession("exportreturn"))
            End Get
            Set(ByVal value As String)
                TableSession("exportreturn") = value
            End Set
        End Property

        Public EventCancelled As Boolean = False

        Public Sub Dispose()
        End Sub
    End Class

    '
    ' Field
    '
    Public Class cField
        Public TblVar As String
        Public FldName As String
        Public Visible As Boolean = True
        Public [ReadOnly] As Boolean = False
        Public FldIsDetailKey As Boolean = False
        Public UploadPath As String = ""
        Public Upload As cUpload
        Public CurrentValue As Object
        Public OldValue As Object
        Public EditValue As Object
        Public ViewValue As Object
        Public HrefValue As Object = ""
        Public TooltipValue As String = ""
        Public CustomMsg As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public CellAttrs As New OrderedDictionary
        Public ViewAttrs As New OrderedDictionary
        Public EditAttrs As New OrderedDictionary
        Public LinkAttrs As New OrderedDictionary
        Private m_DbValue As Object

        Public Sub New(ByVal tblVar As String, ByVal fldName As String)
            Me.TblVar = tblVar
            Me.FldName = fldName
            Upload = New cUpload(tblVar, fldName)
        End Sub

        ' Caption from the language file, else the field name
        Public ReadOnly Property FldCaption() As String
            Get
                Return Language.FieldPhrase(TblVar, FldName, "FldCaption", FldName)
            End Get
        End Property

        ' Caption of option i of a flag (1 = set, 2 = not set), empty when the file has none
        Public ReadOnly Property FldTagCaption(ByVal i As Integer) As String
            Get
                Return Language.FieldPhrase(TblVar, FldName, "FldTagCaption" & i, "")
            End Get
        End Property

        ' View value in a list, a blank cell when empty
        Public ReadOnly Property ListViewValue() As Object
            Get
                If ew_Empty(ViewValue) Then Return "&nbsp;"
                Return ViewValue
            End Get
        End Property

        ' Value kept in the session, such as the key of a fixed master record
        Public Property SessionValue() As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue")
            End Get
            Set(ByVal value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue") = value
            End Set
        End Property

        ' Set the value to store, or the default when it is empty
        Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal def As Object, ByVal skip As Boolean)
            If skip Then Return
            If ew_Empty(value) Then value = def
            m_DbValue = value
            rs(FldName) = value
        End Sub

        Private m_FormValue As Object

        Public Property FormValue() As Object
            Get
                Return m_FormValue
            End Get
            Set(ByVal value As Object)
                m_FormValue = value
                CurrentValue = value
            End Set
        End Property

        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal value As Object)
                m_DbValue = value
                CurrentValue = value
            End Set
        End Property

        Private m_QueryStringValue As String

        Public Property QueryStringValue() As String
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal value As String)
                m_QueryStringValue = value
                CurrentValue = value
            End Set
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return ew_AttributesToHtml(CellAttrs, "")
            End Get
        End Property

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return ew_AttributesToHtml(ViewAttrs, ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return ew_AttributesToHtml(EditAttrs, EditCustomAttributes)
            End Get
        End Property

        ' Link attributes, empty when the field has no link
        Public ReadOnly Property LinkAttributes() As String
            Get
                If ew_Empty(HrefValue) Then Return ""
                Return " href=""" & ew_HtmlEncode(HrefValue) & """" & ew_AttributesToHtml(LinkAttrs, LinkCustomAttributes)
            End Get
        End Property

        Public Sub ResetAttrs()
            CellAttrs.Clear()
            ViewAttrs.Clear()
            EditAttrs.Clear()
            LinkAttrs.Clear()
            ViewCustomAttributes = ""
            EditCustomAttributes = ""
            LinkCustomAttributes = ""
        End Sub
    End Class

    '
    ' Upload field: the file posted for the field and the Keep/Remove/Replace choice (a_<field>
    ' 1/2/3), kept in the session between posts
    '
    Public Class cUpload
        Public TblVar As String
        Public FldVar As String
        Public Index As Integer = -1 ' row of a grid: x1_Photo in row 1
        Public DbValue As Object = DBNull.Value ' stored file name
        Public Action As String = ""
        Public Value As Object = DBNull.Value ' content of the posted file
        Public FileName As String = ""
        Public FileSize As Integer = 0
        Public Message As String = ""

        Public Sub New(ByVal tblVar As String, ByVal fldVar As String)
            Me.TblVar = tblVar
            Me.FldVar = fldVar
        End Sub

        Private ReadOnly Property SessionKey() As String
            Get
                Return EW_PROJECT_NAME & "_" & TblVar & "_" & FldVar & "_" & Index & "_Upload"
            End Get
        End Property

        ' Keep/Remove/Replace choice of the form
        Public Sub SetForm(ByVal form As cFormObj)
            Action = form.GetValue("a_" & FldVar)
        End Sub

        ' Take the file posted for the field, if any
        Public Function UploadFile() As Boolean
            Value = DBNull.Value
            FileName = ""
            FileSize = 0
            Dim file As HttpPostedFile = HttpContext.Current.Request.Files("x" & If(Index > 0, CStr(Index), "") & "_" & FldVar)
            If file Is Nothing OrElse file.FileName = "" Then Return True
            Try
                Using ms As New MemoryStream()
                    file.InputStream.Position = 0 ' from the start, also when read before
                    file.InputStream.CopyTo(ms)
                    Value = ms.ToArray()
                End Using
                FileName = Path.GetFileName(file.FileName)
                FileSize = file.ContentLength
                Return True
            Catch e As Exception
                Message = e.Message
                Return False
            End Try
        End Function

        Public Sub SaveToSession()
            ew_Session(SessionKey) = New Object() {Action, Value, FileName, FileSize, DbValue}
        End Sub

        Public Sub RestoreFromSession()
            Dim ar() As Object = TryCast(ew_Session(SessionKey), Object())
            If ar Is Nothing Then Return
            Action = CStr(ar(0))
            Value = ar(1)
            FileName = CStr(ar(2))
            FileSize = CInt(ar(3))
        End Sub

        ' Stored file name as last kept in the session, none when nothing is kept
        Public Sub RestoreDbFromSession()
            Dim ar() As Object = TryCast(ew_Session(SessionKey), Object())
            DbValue = If(ar Is Nothing, DBNull.Value, ar(4))
        End Sub

        Public Sub RemoveFromSession()
            HttpContext.Current.Session.Remove(SessionKey)
        End Sub

        ' Write the posted file into the upload folder; an existing file is only overwritten when
        ' asked to
        Public Function SaveToFile(ByVal uploadPath As String, ByVal newFileName As Object, ByVal overwrite As Boolean) As Boolean
            If IsDBNull(Value) Then Return False
            Dim sFolder As String = ew_UploadPathEx(True, uploadPath)
            Dim sFile As String = Path.Combine(sFolder, Convert.ToString(newFileName))
            If Not overwrite AndAlso File.Exists(sFile) Then Return False
            Directory.CreateDirectory(sFolder)
            File.WriteAllBytes(sFile, CType(Value, Byte()))
            Return True
        End Function
    End Class

    '
    ' Connection: the main connection does the writes and transactions, temp readers run on
    ' their own connection
    '
    Public Class cConnection
        Implements IDisposable

        Private m_Conn As SqlConnection
        Private m_Trans As SqlTransaction
        Private m_TempConn As SqlConnection
        Private m_TempReader As SqlDataReader

        Public Shared ReadOnly Property ConnectionString() As String
            Get
                Return System.Configuration.ConfigurationManager.ConnectionStrings(EW_PROJECT_NAME).ConnectionString
            End Get
        End Property

        ' Reader over a query, on the temp connection; params bind @names
        Public Function GetTempDataReader(ByVal sql As String, ByVal ParamArray params() As SqlParameter) As SqlDataReader
            CloseTempDataReader()
            m_TempConn = New SqlConnection(ConnectionString)
            m_TempConn.Open()
            Dim cmd As New SqlCommand(sql, m_TempConn)
            cmd.Parameters.AddRange(params)
            m_TempReader = cmd.ExecuteReader()
            Return m_TempReader
        End Function

        Public Sub CloseTempDataReader()
            If m_TempReader IsNot Nothing Then m_TempReader.Close()
            If m_TempConn IsNot Nothing Then m_TempConn.Close()
            m_TempReader = Nothing
            m_TempConn = Nothing
        End Sub

        ' Key of the row just inserted on the main connection
        Public Function GetLastInsertId() As Object
            Return ExecuteScalar("SELECT SCOPE_IDENTITY()")
        End Function

        ' Current row of a reader as column name / value pairs, Nothing without a row
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            If dr Is Nothing OrElse dr.IsClosed OrElse Not dr.HasRows Then Return Nothing
            Dim row As New OrderedDictionary(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To dr.FieldCount - 1
                row(dr.GetName(i)) = dr.GetValue(i)
            Next
            Return row
        End Function

        ' The main connection, opened on first use
        Private Function MainConnection() As SqlConnection
            If m_Conn Is Nothing Then
                m_Conn = New SqlConnection(ConnectionString)
                m_Conn.Open()
            End If
            Return m_Conn
        End Function

        ' Command on the main connection, in the current transaction
        Private Function NewCommand(ByVal sql As String, ByVal params() As SqlParameter) As SqlCommand
            Dim cmd As New SqlCommand(sql, MainConnection(), m_Trans)
            cmd.Parameters.AddRange(params)
            Return cmd
        End Function

        ' Reader on the main connection, left open while temp readers run
        Public Function GetDataReader(ByVal sql As String, ByVal ParamArray params() As SqlParameter) As SqlDataReader
            Return NewCommand(sql, params).ExecuteReader()
        End Function

        Public Function ExecuteScalar(ByVal sql As String, ByVal ParamArray params() As SqlParameter) As Object
            Return NewCommand(sql, params).ExecuteScalar()
        End Function

        ' Run a statement, return the number of rows affected
        Public Function Execute(ByVal sql As String, ByVal ParamArray params() As SqlParameter) As Integer
            Return NewCommand(sql, params).ExecuteNonQuery()
        End Function

        Public Sub BeginTrans()
            m_Trans = MainConnection().BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            m_Trans.Commit()
            m_Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            m_Trans.Rollback()
            m_Trans = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseTempDataReader()
            If m_Trans IsNot Nothing Then RollbackTrans()
            If m_Conn IsNot Nothing Then m_Conn.Close()
            m_Conn = Nothing
        End Sub
    End Class

    '
    ' Language phrases, table and field captions from lang/english.xml
    '
    Public Class cLanguage
        Private Shared m_Doc As System.Xml.XmlDocument
        Private Shared ReadOnly m_Lock As New Object

        Public Sub New(ByVal page As AspNetMakerPage)
            SyncLock m_Lock
                If m_Doc Is Nothing Then
                    Dim doc As New System.Xml.XmlDocument
                    doc.Load(HttpContext.Current.Server.MapPath("~/lang/english.xml"))
                    m_Doc = doc
                End If
            End SyncLock
        End Sub

        Private Function Lookup(ByVal xpath As String, ByVal def As String) As String
            Dim node As System.Xml.XmlNode = m_Doc.SelectSingleNode(xpath)
            If node Is Nothing Then Return def
            Return node.Attributes("value").Value
        End Function

        Public Function Phrase(ByVal id As String) As String
            Return Lookup("/ew-language/global/phrase[@id='" & id & "']", "")
        End Function

        Public Function TablePhrase(ByVal tblVar As String, ByVal def As String) As String
            Return Lookup("/ew-language/project/table[@id='" & tblVar & "']/phrase[@id='TblCaption']", def)
        End Function

        Public Function FieldPhrase(ByVal tblVar As String, ByVal fldVar As String, ByVal id As String, ByVal def As String) As String
            Return Lookup("/ew-language/project/table[@id='" & tblVar & "']/field[@id='" & fldVar & "']/phrase[@id='" & id & "']", def)
        End Function

        ' Client phrases for ewLanguage.Phrase
        Public Function PhrasesToJson() As String
            Dim parts As New List(Of String)
            For Each node As System.Xml.XmlNode In m_Doc.SelectNodes("/ew-language/global/phrase[@client='1']")
                parts.Add("""" & ew_JsEncode2(node.Attributes("id").Value) & """:""" & ew_JsEncode2(node.Attributes("value").Value) & """")
            Next
            Return "{" & String.Join(",", parts) & "}"
        End Function
    End Class

    '
    ' Advanced security: sign-in kept in the session, "remember me" cookie. This part of the
    ' program holds no user levels: a signed-in user may do everything on every table.
    '
    Public Class cAdvancedSecurity
        Private Const STATUS As String = EW_PROJECT_NAME & "_Status"
        Private Const COOKIE As String = EW_PROJECT_NAME
        Private m_Page As AspNetMakerPage
        Private m_Permitted As Boolean

        Public Sub New(ByVal page As AspNetMakerPage)
            m_Page = page
        End Sub

        Public Function IsLoggedIn() As Boolean
            Return Convert.ToString(ew_Session(STATUS)) = "login"
        End Function

        Public ReadOnly Property CurrentUserName() As String
            Get
                Return Convert.ToString(ew_Session(STATUS & "_UserName"))
            End Get
        End Property

        ' Check a user name and password against Users. A cookie checksum stands for the password
        ' when autologin is set.
        Public Function ValidateUser(ByVal usr As String, ByVal pwd As String, ByVal autologin As Boolean) As Boolean
            If ew_Empty(usr) OrElse ew_Empty(pwd) Then Return False
            Dim bValid As Boolean = False
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [UserID], [UserName], [Password] FROM [dbo].[Users] WHERE [UserName] = @UserName", New SqlParameter("@UserName", usr))
                If dr.Read() Then
                    Dim sPwd As String = Convert.ToString(dr("Password"))
                    If autologin Then
                        bValid = (pwd = PasswordChecksum(sPwd))
                    Else
                        bValid = (pwd = sPwd)
                    End If
                    If bValid Then
                        ew_Session(STATUS) = "login"
                        ew_Session(STATUS & "_UserName") = Convert.ToString(dr("UserName"))
                        ew_Session(STATUS & "_UserID") = dr("UserID")
                        ew_Session(STATUS & "_Checksum") = PasswordChecksum(sPwd)
                    End If
                End If
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return bValid
        End Function

        ' Hash of the stored password; the cookie never holds the password itself
        Public Shared Function PasswordChecksum(ByVal pwd As String) As String
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(pwd))).Replace("-", "").ToLowerInvariant()
            End Using
        End Function

        ' Remember the signed-in user in a cookie, or forget it
        Public Sub WriteAutoLoginCookie(ByVal remember As Boolean)
            Dim ck As New HttpCookie(COOKIE)
            If remember Then
                ck("UserName") = CurrentUserName
                ck("Checksum") = Convert.ToString(ew_Session(STATUS & "_Checksum"))
                ck.Expires = DateTime.Now.AddDays(365)
            Else
                ck.Expires = DateTime.Now.AddDays(-1)
            End If
            ck.HttpOnly = True
            HttpContext.Current.Response.Cookies.Add(ck)
        End Sub

        ' Sign in from the "remember me" cookie
        Public Sub AutoLogin()
            Dim ck As HttpCookie = HttpContext.Current.Request.Cookies(COOKIE)
            If ck Is Nothing Then Return
            If ew_NotEmpty(ck("UserName")) AndAlso ew_NotEmpty(ck("Checksum")) Then ValidateUser(ck("UserName"), ck("Checksum"), True)
        End Sub

        ' URL to return to after signing in
        Public Sub SaveLastUrl()
            ew_Session(STATUS & "_LastUrl") = ew_CurrentUrl()
        End Sub

        Public ReadOnly Property LastUrl() As String
            Get
                Return Convert.ToString(ew_Session(STATUS & "_LastUrl"))
            End Get
        End Property

        Public Sub LoadCurrentUserLevel(ByVal table As String)
            m_Permitted = IsLoggedIn()
        End Sub

        Public ReadOnly Property CanView() As Boolean
            Get
                Return m_Permitted
            End Get
        End Property

        Public ReadOnly Property CanEdit() As Boolean
            Get
                Return m_Permitted
            End Get
        End Property

        Public ReadOnly Property CanAdd() As Boolean
            Get
                Return m_Permitted
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return m_Permitted
            End Get
        End Property

        ' The user ID is kept in the session at sign-in
        Public Sub LoadUserID()
        End Sub

        ' TablePermission Loading event
        Public Sub TablePermission_Loading()
        End Sub

        ' TablePermission Loaded event
        Public Sub TablePermission_Loaded()
        End Sub

        ' UserID Loading event
        Public Sub UserID_Loading()
        End Sub

        ' UserID Loaded event
        Public Sub UserID_Loaded()
        End Sub
    End Class

    '
    ' Posted form values
    '
    Public Class cFormObj
        Public Index As Integer = -1

        ' Name of a field in the current row: x_Title is x1_Title in row 1 of a grid
        Private Function IndexedName(ByVal name As String) As String
            If Index <= 0 Then Return name
            Return name.Substring(0, 1) & Index & name.Substring(1)
        End Function

        Public Function GetValue(ByVal name As String) As String
            Return ew_Post(IndexedName(name))
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            Return HttpContext.Current.Request.Form(IndexedName(name)) IsNot Nothing
        End Function
    End Class

    '
    ' List options (export links)
    '
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public Visible As Boolean = True

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class cListOptions
        Public Items As New List(Of cListOption)
        Public Tag As String = "td"
        Public Separator As String = ""

        Public Function Add(ByVal name As String) As cListOption
            Dim item As New cListOption(name)
            Items.Add(item)
            Return item
        End Function

        Public Sub HideAllOptions()
            For Each item As cListOption In Items
                item.Visible = False
            Next
        End Sub

        ' Write the visible options
        Public Sub Render(ByVal part As String)
            Dim parts As New List(Of String)
            For Each item As cListOption In Items
                If item.Visible Then parts.Add("<" & Tag & " class=""ewListOption" & item.Name & """>" & item.Body & "</" & Tag & ">")
            Next
            ew_Write(String.Join(Separator, parts))
        End Sub
    End Class
End Class
