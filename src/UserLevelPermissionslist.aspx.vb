Public Class UserLevelPermissionslist
    Inherits AspNetMaker9_Travel_System_Centralized
    Public UserLevelPermissions_list As cUserLevelPermissions_list

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CurrentPage is set before Page_Init, so code that runs during the security checks and
        ' load events can already reach this page object.
        UserLevelPermissions_list = New cUserLevelPermissions_list(Me)
        CurrentPage = UserLevelPermissions_list
        UserLevelPermissions_list.Page_Init()

        ' Set buffer on
        Response.Buffer = True
        ew_Header(False)

        ' Page main processing
        UserLevelPermissions_list.Page_Main()
    End Sub

    '
    ' Page UnLoad event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The page object is disposed only if Page_Load got as far as creating it.
        If UserLevelPermissions_list IsNot Nothing Then UserLevelPermissions_list.Dispose()
    End Sub

    Public Class cUserLevelPermissions_list
        Inherits AspNetMakerPage
        Implements IDisposable

        '
        ' Private variables
        '
        Private RsWrk As ArrayList
        Private drWrk As System.Data.Common.DbDataReader

        Private sSqlWrk As String ' Sql
        Private sWhereWrk As String ' Where
        Private sFilterWrk As String ' Filter

        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary

        Private armultiwrk() As String

        '
        ' Public page variables
        '
        Public AddUrl As String = "" ' Url to Add page
        Public EditUrl As String = "" ' Url to Edit page
        Public CopyUrl As String = "" ' Url to Copy page
        Public DeleteUrl As String = "" ' Url to Delete page
        Public ViewUrl As String = "" ' Url to View page
        Public ListUrl As String = "" ' Url to List page
        Public ExportPrintUrl As String = "" ' Url to Print page
        Public ExportHtmlUrl As String = "" ' Url to Html page
        Public ExportExcelUrl As String = "" ' Url to Export to Excel
        Public ExportWordUrl As String = "" ' Url to Export to Word
        Public ExportXmlUrl As String = "" ' Url to Export to XML
        Public ExportCsvUrl As String = "" ' Url to Export to CSV
        Public ExportPdfUrl As String = "" ' Url to Export to PDF
        Public InlineAddUrl As String = "" ' Url to Inline Add page
        Public InlineCopyUrl As String = "" ' Url to Inline Copy page
        Public InlineEditUrl As String = "" ' Url to Inline Edit page
        Public GridAddUrl As String = "" ' Url to Grid Add page
        Public GridEditUrl As String = "" ' Url to Grid Edit page
        Public MultiDeleteUrl As String = "" ' Url to multi delete records
        Public MultiUpdateUrl As String = "" ' Url to multi update records
        Public PageHeader As String = "" ' Page Header
        Public PageFooter As String = "" ' Page Footer
        Public DisplayRecs As Integer ' Number of display records per page
        Public StartRec As Integer ' Start record
        Public StopRec As Integer ' Stop record
        Public TotalRecs As Integer ' Total records
        Public RecRange As Integer ' Number of display pages
        Public SearchWhere As String ' Search where clause
        Public RecCnt As Integer ' Record count
        Public EditRowCnt As Integer ' Edit row count
        Public RowCnt As Integer ' Row count
        Public RowIndex As Object ' Row index
        Public KeyCount As Integer = 0 ' Key count
        Public RowAction As String = "" ' Row action
        Public RowOldKey As String = "" ' Row old key (for copy)
        Public RecPerRow As Integer ' Record per row
        Public ColCnt As Integer ' Column count
        Public DbMasterFilter As String ' Master filter
        Public DbDetailFilter As String ' Detail filter
        Public MasterRecordExists As Boolean
        Public ListOptions As cListOptions ' List options
        Public ExportOptions As cListOptions ' Export options
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public Priv As Integer
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public OldRecordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        '
        ' Message
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        '
        ' Failure Message
        '
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        '
        ' Success Message
        '
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            Dim sMessage As String
            Dim sSuccessMessage As String
            Dim sErrorMessage As String

            ' Get message
            sMessage = Message
            ' Message_Showing may change the text before it is written. The Session entry is
            ' cleared only when the text left over is non-empty.
            Message_Showing(sMessage, "")

            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Get success message
            sSuccessMessage = SuccessMessage
            Message_Showing(sSuccessMessage, "success")

            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Get error message
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")

            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If

        End Sub

        ' -----------------
        '  Page URL
        ' -----------------
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append "name=value" straight
                ' away, as the export and add URLs in the constructor do.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If UserLevelPermissions.UseTokenInUrl Then sUrl &= "t=" & UserLevelPermissions.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()

            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' When tokens are used, a "t" value in the query string overrides one from the posted
            ' form. Without tokens, every request is treated as being for this page.
            If UserLevelPermissions.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (UserLevelPermissions.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (UserLevelPermissions.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

#Region "Page Class Members"

        Public ReadOnly Property AspNetPage() As UserLevelPermissionslist
            Get
                Return CType(m_ParentPage, UserLevelPermissionslist)
            End Get
        End Property

#Region "Table Class Members"

        '' Table object (UserLevelPermissions)
        Public Property UserLevelPermissions() As cUserLevelPermissions
            Get
                Return ParentPage.UserLevelPermissions
            End Get
            Set(ByVal v As cUserLevelPermissions)
                ParentPage.UserLevelPermissions = v
            End Set
        End Property

        '' Table object (Users)
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

#End Region ' Table Class Members

#End Region ' Page Class Members

#Region "Page Class"

        '
        ' Page Class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"

            ' Initialize Page Id (for backward compatibility)
            m_PageObjName = "UserLevelPermissions_list"

            ' Initialize Page Id
            m_PageObjTypeName = "cUserLevelPermissions_list"

            ' Initialize language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Initialize table objects
            If UserLevelPermissions Is Nothing Then UserLevelPermissions = New cUserLevelPermissions(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize Table Name
            m_TableName = "UserLevelPermissions"

            ' Initialize Page Object
            m_Table = UserLevelPermissions
            CurrentTable = UserLevelPermissions

            ' Export page path
            ExportPrintUrl = PageUrl & "export=print"
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Page URLs
            AddUrl = "UserLevelPermissionsadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "UserLevelPermissionsdelete.aspx"
            MultiUpdateUrl = "UserLevelPermissionsupdate.aspx"

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()

            ' Initialize list and export options
            ListOptions = New cListOptions
            ExportOptions = New cListOptions
            ' Export links are drawn as span elements separated by two non-breaking spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"

        End Sub

        '
        ' Initialize page object when first run.
        ' - Security check
        ' - Set up export and list options
        ' - Call page load event
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried before the user is sent to the login page. The current
            ' URL is saved so the user can come back after logging in.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Response.Redirect(String) ends the response, so nothing after this runs for a
                ' user who is not logged in.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            ' Listing permissions needs admin rights on top of being logged in. Users without them
            ' are sent to the login page the same way.
            If Not Security.CanAdmin Then ' System admin
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                UserLevelPermissions.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                UserLevelPermissions.Export = ew_Post("exporttype")
            Else
                UserLevelPermissions.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = UserLevelPermissions.Export ' Get export parameter, used in header
            gsExportFile = UserLevelPermissions.TableVar ' Get export file, used in header

            ' Get grid add count
            Dim gridaddcnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Only a positive grid-add count replaces the table's current setting. Missing or
            ' non-numeric values convert to a count that is ignored here.
            If gridaddcnt > 0 Then UserLevelPermissions.GridAddRowCount = gridaddcnt

            ' Set up list options
            SetupListOptions()

            ' Setup export options
            Call SetupExportOptions()

            ' Call Page Load event
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' An empty URL means the page is cleaned up without a redirect.
            Page_Terminate("")
        End Sub

        Public Sub Page_Terminate(ByVal url As String)
            ' The unload events run first, and Page_Redirecting may still change the target URL.
            ' The connection and table objects are disposed before any redirect.
            Page_Unload() ' Page Unload event

            ' Global Page Unloaded event
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sUrl As String = url
            Page_Redirecting(sUrl)

            ' Close connection
            Conn.Dispose()

            ' Clean up objects
            UserLevelPermissions.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sUrl) Then
                ' Response.Buffer is turned on in Page_Load, so this clears any output already
                ' written before the redirect.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sUrl)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            DisplayRecs = 20 ' Load default
            RecRange = 10

            ' Initialize
            RecCnt = 0

            ' Build filter
            Dim sFilter As String = ""
            DbMasterFilter = ""
            DbDetailFilter = ""

            ' Query-string commands for paging, reset and sorting are applied only to requests for
            ' this page. Other requests reuse the settings held in Session.
            If IsPageRequest() Then ' Validate request

                ' Set up records per page
                SetUpDisplayRecs()

                ' Handle reset command
                ResetCmd()

                ' Hide options for export and grid add/edit
                If ew_NotEmpty(UserLevelPermissions.Export) OrElse UserLevelPermissions.CurrentAction = "gridadd" OrElse UserLevelPermissions.CurrentAction = "gridedit" Then
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Set up display record count
            If UserLevelPermissions.RecordsPerPage = -1 OrElse UserLevelPermissions.RecordsPerPage > 0 Then
                DisplayRecs = UserLevelPermissions.RecordsPerPage
            Else
                DisplayRecs = 20
            End If
            LoadSortOrder()

            ' "(0=1)" is never true, so a user without list permission gets an empty list instead
            ' of an error.
            If Not Security.CanList Then
                sFilter = "(0=1)" ' Filter all records
            End If
            ' The detail filter and the search filter are added on top of the permission filter,
            ' so "(0=1)" still applies to the combined filter.
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Save search criteria
            UserLevelPermissions.SessionWhere = sFilter

            ' Build filter
            UserLevelPermissions.CurrentFilter = ""

        End Sub

        '
        ' Set up number of records displayed per page
        '
        Public Sub SetUpDisplayRecs()
            Dim sWrk As String = ew_Get("RecPerPage") ' Get from QueryString
            ' Nothing changes unless RecPerPage is in the query string. "all" means -1, a number
            ' is used as given, and any other text falls back to 20.
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If
                UserLevelPermissions.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                UserLevelPermissions.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up sorting order
        '
        Public Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                UserLevelPermissions.CurrentOrder = ew_Get("order")
                UserLevelPermissions.CurrentOrderType = ew_Get("ordertype")
                ' UpdateSort is called for each sortable column, so sorting by one column is
                ' handled for all three.
                UserLevelPermissions.UpdateSort(UserLevelPermissions.UserLevelID)
                UserLevelPermissions.UpdateSort(UserLevelPermissions.zTableName)
                UserLevelPermissions.UpdateSort(UserLevelPermissions.Permission)
                ' A new sort order sends the user back to the first page.
                UserLevelPermissions.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Load sort order parameters
        '
        Public Sub LoadSortOrder()
            Dim sOrderBy As String = UserLevelPermissions.SessionOrderBy
            ' The table's default ORDER BY is copied into Session only when no order is saved yet,
            ' so an order the user chose is kept.
            If sOrderBy = "" Then
                If UserLevelPermissions.SqlOrderBy <> "" Then
                    sOrderBy = UserLevelPermissions.SqlOrderBy
                    UserLevelPermissions.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        '
        ' Reset command
        ' - cmd=resetsort (Reset sort parameters)
        '
        Public Sub ResetCmd()
            Dim sCmd As String

            ' Get reset cmd
            If ew_Get("cmd") <> "" Then
                sCmd = ew_Get("cmd")

                ' Reset sort criteria
                If ew_SameText(sCmd, "resetsort") Then
                    UserLevelPermissions.SessionOrderBy = ""
                    UserLevelPermissions.UserLevelID.Sort = ""
                    UserLevelPermissions.zTableName.Sort = ""
                    UserLevelPermissions.Permission.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                UserLevelPermissions.StartRecordNumber = StartRec
            End If

        End Sub

        '
        ' Set up list options
        '
        Public Sub SetupListOptions()

            ' Call ListOptions_Load event
            ListOptions_Load()
        End Sub

        '
        ' Render list options
        '
        Public Sub RenderListOptions()

            ' The default options are loaded before the extension and Rendered hooks, so those
            ' hooks can change them.
            ListOptions.LoadDefault()

            ' Call ListOptions_Rendered event
            RenderListOptionsExt()
            ListOptions_Rendered()
        End Sub

        '
        ' Render list options (extension code)
        '
        Public Sub RenderListOptionsExt()
        End Sub

        '
        ' Set up starting record parameters
        '
        Public Sub SetUpStartRec()

            ' Check for a START parameter
            If DisplayRecs = 0 Then Exit Sub
            If IsPageRequest() Then
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    UserLevelPermissions.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' Turns a page number into the first record of that page. For example, pageno
                    ' 3 with 20 records per page gives (3 - 1) * 20 + 1 = 41.
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    UserLevelPermissions.StartRecordNumber = StartRec
                End If
            End If
            ' The session value always wins here, so a start taken from the query string only
            ' counts once it has been saved above. Otherwise the last saved position is reused.
            StartRec = UserLevelPermissions.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                UserLevelPermissions.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                ' VB integer division truncates toward zero, so with no records (TotalRecs 0) this
                ' gives (-1 \ 20) * 20 + 1 = 1 rather than a negative start.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                UserLevelPermissions.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' A start that is off a page boundary is moved down to one. For example, start 35
                ' at 20 per page becomes (34 \ 20) * 20 + 1 = 21.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                UserLevelPermissions.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load recordset
        '
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            Dim dr As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            UserLevelPermissions.Recordset_Selecting(UserLevelPermissions.CurrentFilter)

            ' Load List page SQL
            Dim sSql As String = UserLevelPermissions.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                Dim sCntSql As String = UserLevelPermissions.SelectCountSQL
                ' If the count query throws, TotalRecs stays -1 and the rows are counted from the
                ' data reader instead.
                TotalRecs = Me.Conn.ExecuteScalar(sCntSql)
            Catch
                TotalRecs = -1
            End Try
            dr = Conn.GetDataReader(sSql)
            ' A SqlDataReader is forward-only, so counting its rows uses it up. It is closed and
            ' the same SQL is run again to get a fresh reader for display. When the count query
            ' failed and there are no rows, TotalRecs is left at -1.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then ' Get record count
                TotalRecs = 0
                While dr.Read
                    TotalRecs = TotalRecs + 1
                End While
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            UserLevelPermissions.Recordset_Selected(dr)

            Return dr
        End Function

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing

            ' Call Row Selecting event
            Dim sFilter As String = UserLevelPermissions.KeyFilter
            UserLevelPermissions.Row_Selecting(sFilter)

            ' Load SQL based on filter
            UserLevelPermissions.CurrentFilter = sFilter
            Dim sSql As String = UserLevelPermissions.SQL
            ' Any exception, or a key filter that matches no row, returns False. The Finally block
            ' closes the temporary reader on every path, including the early Exit Function.
            Try
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read() Then
                    LoadRow = False
                    Exit Function
                End If
                LoadRowValues(dr) ' Load row values
                Return True
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)

            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            ' The Row_Selected event runs before the field values are copied from the row
            ' dictionary.
            UserLevelPermissions.Row_Selected(row)
            UserLevelPermissions.UserLevelID.DbValue = row("UserLevelID")
            UserLevelPermissions.zTableName.DbValue = row("TableName")
            UserLevelPermissions.Permission.DbValue = row("Permission")
        End Sub

        ' Load Old Record
        Public Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' Both key parts are needed. If either is empty, no query is run, OldRecordset is set
            ' to Nothing and the function returns False.
            If ew_NotEmpty(UserLevelPermissions.GetKey("UserLevelID")) Then
                UserLevelPermissions.UserLevelID.CurrentValue = UserLevelPermissions.GetKey("UserLevelID") ' UserLevelID
            Else
                bValidKey = False
            End If
            If ew_NotEmpty(UserLevelPermissions.GetKey("zTableName")) Then
                UserLevelPermissions.zTableName.CurrentValue = UserLevelPermissions.GetKey("zTableName") ' TableName
            Else
                bValidKey = False
            End If
            If bValidKey Then
                UserLevelPermissions.CurrentFilter = UserLevelPermissions.KeyFilter
                Dim sSql As String = UserLevelPermissions.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read() Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
                bValidKey = False
            Else
                OldRecordset = Nothing
            End If

            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()

            ' Initialize URLs
            ViewUrl = UserLevelPermissions.ViewUrl
            EditUrl = UserLevelPermissions.EditUrl
            InlineEditUrl = UserLevelPermissions.InlineEditUrl
            CopyUrl = UserLevelPermissions.CopyUrl
            InlineCopyUrl = UserLevelPermissions.InlineCopyUrl
            DeleteUrl = UserLevelPermissions.DeleteUrl

            ' Call Row Rendering event
            UserLevelPermissions.Row_Rendering()

            ' A view row fills in the view values and link attributes. Other row types keep
            ' whatever values they already hold.
            If UserLevelPermissions.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' UserLevelID
                UserLevelPermissions.UserLevelID.ViewValue = UserLevelPermissions.UserLevelID.CurrentValue
                UserLevelPermissions.UserLevelID.ViewCustomAttributes = ""

                ' TableName
                UserLevelPermissions.zTableName.ViewValue = UserLevelPermissions.zTableName.CurrentValue
                UserLevelPermissions.zTableName.ViewCustomAttributes = ""

                ' Permission
                UserLevelPermissions.Permission.ViewValue = UserLevelPermissions.Permission.CurrentValue
                UserLevelPermissions.Permission.ViewCustomAttributes = ""

                ' UserLevelID
                UserLevelPermissions.UserLevelID.LinkCustomAttributes = ""
                UserLevelPermissions.UserLevelID.HrefValue = ""
                UserLevelPermissions.UserLevelID.TooltipValue = ""

                ' TableName
                UserLevelPermissions.zTableName.LinkCustomAttributes = ""
                UserLevelPermissions.zTableName.HrefValue = ""
                UserLevelPermissions.zTableName.TooltipValue = ""

                ' Permission
                UserLevelPermissions.Permission.LinkCustomAttributes = ""
                UserLevelPermissions.Permission.HrefValue = ""
                UserLevelPermissions.Permission.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If UserLevelPermissions.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                UserLevelPermissions.Row_Rendered()
            End If
        End Sub

        '
        ' Setup export options
        '
        Public Sub SetupExportOptions()
            Dim item As cListOption
            ' Print is the only export link shown by default. The other export and email links are
            ' built but start hidden.
            item = ExportOptions.Add("print")
            item.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            item.Visible = True
            item = ExportOptions.Add("excel")
            item.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("word")
            item.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("html")
            item.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("xml")
            item.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("csv")
            item.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("pdf")
            item.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            item.Visible = False
            item = ExportOptions.Add("email")
            item.Body = "<a name=""emf_UserLevelPermissions"" id=""emf_UserLevelPermissions"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_UserLevelPermissions',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fUserLevelPermissionslist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            item.Visible = False

            ' Hide options for export
            If ew_NotEmpty(UserLevelPermissions.Export) OrElse ew_NotEmpty(UserLevelPermissions.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        '
        ' Export PDF
        '
        Public Sub ExportPDF(ByVal html As String)
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

#Region "Page Event Functions"

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        '   type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        '   Return error message in CustomError
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            Form_CustomValidate = True
        End Function

        ' ListOptions Load event
        Public Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Public Sub ListOptions_Rendered()
        End Sub

#End Region

#End Region

    End Class

End Class
