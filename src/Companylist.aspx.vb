''' <summary>
''' Serves the Company list page: the outer page class creates a nested page object on load, runs
''' its security and option setup and then its main routine, and disposes it on unload. Page_Main
''' reads query-string commands for records per page, resets, search values and sort order, and
''' stores them on the Company table object. It leaves the combined WHERE text in
''' Company.SessionWhere for the record-loading steps. LoadRecordset sets TotalRecs, which
''' SetUpStartRec needs to clamp the page window. LoadRowValues fills the Company fields and the
''' CompanyDictionary detail count, RenderRow turns them into display values and captures the row
''' URLs, and RenderListOptions builds the per-row links from both. The table objects live on the
''' parent page and are shared with it, and Page_Terminate disposes them and can redirect.
''' </summary>
Public Class Companylist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Holds the nested page object for the current request; it is created in Page_Load and
    ''' disposed in Page_Unload, so it is Nothing before the first and released after the second.
    ''' </summary>
    Public Company_list As cCompany_list

    '
    ' Page Load event
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        ' The nested object receives this page as its parent, so the table objects and the
        ' language object it creates are stored on, and shared with, this page.
        Company_list = New cCompany_list(Me)
        ' Published as CurrentPage before Page_Init runs, so anything that reads CurrentPage
        ' during initialisation already sees this object.
        CurrentPage = Company_list
        Company_list.Page_Init()
        ' With buffering on, output stays on the server, so a later Response.Clear followed by
        ' Redirect in Page_Terminate can still discard what was written and send only the
        ' redirect.
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main depends on Page_Init having run first: login and permission checks, export
        ' settings and the two option lists it may hide are all prepared there.
        Company_list.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        ' The guard covers an unload where Page_Load never assigned the object, for example when
        ' loading failed early.
        If Company_list IsNot Nothing Then
            ' Dispose calls Page_Terminate with an empty URL, so the connection and table objects
            ' are released without any redirect.
            Company_list.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cCompany_list
        Inherits AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' Scratch state for the lookups in RenderRow: each lookup overwrites the reader, SQL,
        ''' WHERE and filter text before using them, so no value here carries meaning from one
        ''' lookup to the next.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        ''' <summary>
        ''' Receives the rows for the CountryID and CityID search dropdowns in RenderRow, with a
        ''' placeholder row inserted at index 0 before it is handed to the field.
        ''' </summary>
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String

        ''' <summary>
        ''' The view, edit, copy and delete URLs are replaced for every row by RenderRow from the
        ''' Company object, while the export, inline-add, grid and multi-record URLs are set once in
        ''' the constructor.
        ''' </summary>
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Rows per page: -1 means all records, 1000 is the default used when nothing valid is
        ''' stored, and 0 makes SetUpStartRec return without computing a page window.
        ''' </summary>
        Public DisplayRecs As Integer
        ''' <summary>
        ''' One-based number of the first record on the current page; SetUpStartRec keeps it on a
        ''' page boundary and mirrors it into Company.StartRecordNumber.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        ''' <summary>
        ''' Set by LoadRecordset; it stays -1 when neither the count query nor reading the rows
        ''' produced a count.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecRange As Integer
        ''' <summary>
        ''' WHERE text built in Page_Main from the advanced and basic search criteria; when nothing
        ''' new was built, Page_Main falls back to the text saved on Company from an earlier
        ''' request.
        ''' </summary>
        Public SearchWhere As String
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer
        ''' <summary>
        ''' Page_Main sets both filters to empty; DbDetailFilter is still combined into the final
        ''' list filter there.
        ''' </summary>
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean

        ''' <summary>
        ''' Per-row action links added by SetupListOptions and filled for each row by
        ''' RenderListOptions; ExportOptions below holds the page-level export links instead.
        ''' </summary>
        Public ListOptions As cListOptions ' List options
        Public ExportOptions As cListOptions ' Export options
        Public MultiSelectKey As String
        ''' <summary>
        ''' True when the request carried no new search values, so stored criteria were reloaded;
        ''' set by RestoreSearchParms and read by Page_Main.
        ''' </summary>
        Public RestoreSearch As Boolean
        Public Priv As Integer
        ''' <summary>
        ''' Number of CompanyDictionary rows linked to the last record read by LoadRowValues;
        ''' RenderListOptions puts it into the detail link, so it must be refreshed for each row
        ''' before that link is built.
        ''' </summary>
        Public CompanyDictionary_Count As Integer
        Public Recordset As System.Data.SqlClient.SqlDataReader
        ''' <summary>
        ''' Set by LoadOldRecord to the reader for the record named by the session key, or to
        ''' Nothing when no key is stored.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        '
        ' Page Message
        '
        Public Property Message As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(value As String)
                ' The setter appends rather than replaces: the stored text and the new value are
                ' merged by ew_AddMessage and written back, so messages set several times in one
                ' request accumulate until ShowMessage clears them. Convert.ToString turns a
                ' missing session entry into an empty string.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Follows the same accumulate-in-session pattern as Message under its own key, so
        ''' ShowMessage can style failures separately.
        ''' </summary>
        Public Property FailureMessage As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(value As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Same accumulate-in-session pattern, kept under a separate key for success text.
        ''' </summary>
        Public Property SuccessMessage As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(value As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            ' Each of the three messages is read in the order plain, success, failure. It is
            ' offered to Message_Showing, which may rewrite it by reference, and is written as a
            ' paragraph with its own CSS class only when non-empty. It is then cleared in the
            ' session, so each message is shown once.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            sMessage = SuccessMessage
            Message_Showing(sMessage, "success")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sMessage = FailureMessage
            Message_Showing(sMessage, "failure")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so a parameter can be appended directly,
                ' as the constructor does with "export=print".
                Dim sUrl As String = ew_CurrentPage() & "?"
                ' With UseTokenInUrl on, the table variable travels as the "t" parameter, which
                ' IsPageRequest later compares against Company.TableVar.
                If Company.UseTokenInUrl Then sUrl &= "t=" & Company.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            ' Page_DataRendering receives the header by reference and may change or blank it;
            ' nothing is written when the result is empty.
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
            ' Page_DataRendered may change the footer by reference before the empty check decides
            ' whether it is written.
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
            ' With tokens on, a request belongs to this page only when its "t" value equals
            ' Company.TableVar. The query-string value is checked after the posted one and
            ' overrides it, and a request carrying neither stays False. Without tokens, every
            ' request counts as a page request.
            If Company.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not (ObjForm Is Nothing) Then bPageRequest = (Company.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bPageRequest = (Company.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        '
        ' ASP.NET page object
        '
        Public ReadOnly Property AspNetPage() As Companylist
            Get
                ' CType throws InvalidCastException if the stored parent page is not a
                ' Companylist.
                Return CType(m_ParentPage, Companylist)
            End Get
        End Property

        '
        ' Table object (Company)
        '
        Public Property Company() As cCompany
            Get
                ' The table object is stored on the parent page, so this object and the parent
                ' share one instance; the constructor creates it only when the parent holds none.
                Return ParentPage.Company
            End Get
            Set(value As cCompany)
                ParentPage.Company = value
            End Set
        End Property

        '
        ' Table object (CompanyDictionary)
        '
        Public Property CompanyDictionary() As cCompanyDictionary
            Get
                Return ParentPage.CompanyDictionary
            End Get
            Set(value As cCompanyDictionary)
                ParentPage.CompanyDictionary = value
            End Set
        End Property

        '
        ' User table object (Users)
        '
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(value As cUsers)
                ParentPage.Users = value
            End Set
        End Property

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' These identity fields name this object to the shared base class: page id "list" and
            ' the object and type names of this nested class.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "Company_list"
            m_PageObjTypeName = "cCompany_list"

            ' Language object
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)

            ' Table objects
            If Company Is Nothing Then Company = New cCompany(Me)
            ' Each table object is created only when the parent page does not already hold one, so
            ' an existing instance is reused rather than replaced.
            If CompanyDictionary Is Nothing Then CompanyDictionary = New cCompanyDictionary(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "Company"
            ' m_Table and CurrentTable both point at the shared Company object, which makes it the
            ' main table for this page.
            m_Table = Company
            CurrentTable = Company

            ' Export options
            ExportPrintUrl = PageUrl & "export=print"
            ' Each export URL is PageUrl plus an "export" value, which Page_Init later reads back
            ' into Company.Export.
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Page URLs
            AddUrl = "Companyadd.aspx?showdetail="
            ' The inline and grid URLs reload this same page with an "a" action, while add,
            ' multi-delete and multi-update go to separate pages.
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "Companydelete.aspx"
            MultiUpdateUrl = "Companyupdate.aspx"

            ' Open connection to the database
            If Me.Conn Is Nothing Then Me.Conn = New cConnection

            ' List options
            ListOptions = New cListOptions()

            ' Export options
            ExportOptions = New cListOptions()
            ' Export links render inside span tags separated by two non-breaking spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is attempted first. If the user is still not logged in, the
            ' current URL is saved for the return trip and the page terminates toward login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for TableName are loaded between the two permission events. Login is
            ' then checked again, and a user without list permission is also sent to login.aspx
            ' with the URL saved.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Page_Main also applies a "(0=1)" filter when CanList is false, so rows stay hidden
            ' whenever this check fails.
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between its two events.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' A query-string "export" value wins over a posted "exporttype". When neither is
                ' present this is a normal view, and the current URL is kept as the return target
                ' for a later export.
                Company.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                Company.Export = ew_Post("exporttype")
            Else
                Company.ExportReturnUrl = ew_CurrentUrl()
            End If
            ' The export type and the table variable are copied into globals so that output
            ' outside this object can use them.
            gsExport = Company.Export
            gsExportFile = Company.TableVar ' Get export file, used in header

            ' Only a count above zero changes Company.GridAddRowCount; zero, negative or
            ' unconvertible values leave the table's existing count.
            Dim iGridAddRowCount As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            If iGridAddRowCount > 0 Then ' Add grid row
                Company.GridAddRowCount = iGridAddRowCount
            End If

            ' Setup list and export options
            SetupListOptions()
            ' Both option lists are built here, before Page_Main, because Page_Main may hide them.
            ' ParentPage.Page_Loading runs before this object's own Page_Load hook.
            SetupExportOptions()
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose reuses Page_Terminate with an empty URL, so it performs the same cleanup
            ' without a redirect.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(url As String)
            ' Order: the unload hooks run first, then Page_Redirecting, which may rewrite url by
            ' reference. Next the connection and the three table objects are disposed, and the
            ' redirect, if any, uses the url as Page_Redirecting left it.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Table object (Company)
            Company.Dispose()

            ' Table object (CompanyDictionary)
            CompanyDictionary.Dispose()

            ' User table object (Users)
            Users.Dispose()

            ' Redirect
            If ew_NotEmpty(url) Then
                ' Clear discards buffered output so the client receives only the redirect.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            ' Defaults before the request is parsed: 1000 rows a page, a RecRange of 10 and a
            ' record counter of 0.
            DisplayRecs = 1000
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String

            ' Advanced search criteria
            Dim sSrchAdvanced As String = ""

            ' Basic search criteria
            Dim sSrchBasic As String = ""
            sFilter = ""

            ' Get query string parameters
            DbMasterFilter = ""
            DbDetailFilter = ""
            ' When IsPageRequest is False, for example on a token mismatch, none of the
            ' request-driven steps run. The page then uses the stored records-per-page value, sort
            ' order and search.
            If IsPageRequest() Then ' Validate request
                ' Order matters: records per page and reset commands are applied before search
                ' values are read. A cmd=reset therefore clears the stored criteria before
                ' RestoreSearchParms may reload them.
                SetUpDisplayRecs() ' Set up display records
                ResetCmd() ' Check reset command

                ' Hide all options
                If ew_NotEmpty(Company.Export) OrElse Company.CurrentAction = "gridadd" OrElse Company.CurrentAction = "gridedit" Then
                    ' During an export or a grid add or edit, both the row action links and the
                    ' export links are hidden.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Get advanced search values
                LoadSearchValues()
                ' A failed validation leaves its text in gsSearchError. That text becomes a
                ' failure message, and the advanced criteria below are then not built.
                If Not ValidateSearch() Then FailureMessage = gsSearchError

                ' Restore search parms from Session if not searching
                RestoreSearchParms()

                ' Call Recordset SearchValidated event
                Company.Recordset_SearchValidated()

                ' Set up sorting order
                SetUpSortOrder()

                ' Get advanced search criteria
                If ew_Empty(gsSearchError) Then
                    ' AdvancedSearchWhere runs only when validation produced no error, so invalid
                    ' input never reaches the WHERE clause.
                    sSrchAdvanced = AdvancedSearchWhere()
                End If
            End If

            ' Restore display records
            If Company.RecordsPerPage = -1 OrElse Company.RecordsPerPage > 0 Then
                ' A stored value of -1 (all) or any positive count is kept; 0 or another negative
                ' value falls back to 1000. For example, 25 stays 25, -1 stays -1, and 0 becomes
                ' 1000.
                DisplayRecs = Company.RecordsPerPage
            Else
                DisplayRecs = 1000 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build search criteria
            ew_AddFilter(SearchWhere, sSrchAdvanced)
            ' The basic criteria are never filled on this page, so only the advanced criteria and
            ' whatever Recordset_Searching adds make up SearchWhere.
            ew_AddFilter(SearchWhere, sSrchBasic)

            ' Call Recordset_Searching event
            Company.Recordset_Searching(SearchWhere)

            ' Save search criteria
            If ew_NotEmpty(SearchWhere) Then
                ' When the search came from somewhere other than the advanced fields, the stored
                ' advanced values are cleared so they do not reappear on a later request. The new
                ' text is then saved on Company.
                If ew_Empty(sSrchAdvanced) Then ResetAdvancedSearchParms()
                Company.SearchWhere = SearchWhere
                ' A new search restarts paging at the first record; a restored one keeps its page.
                If Not RestoreSearch Then
                    StartRec = 1
                    Company.StartRecordNumber = StartRec
                End If
            Else
                ' With no new criteria, the search saved on Company from an earlier request stays
                ' in force.
                SearchWhere = Company.SearchWhere
            End If

            ' Build filter
            sFilter = ""
            ' "(0=1)" is false for every row, so without list permission the filter selects
            ' nothing whatever search text is added after it.
            If Not Security.CanList Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Set up filter
            Company.SessionWhere = sFilter
            ' The list filter goes to SessionWhere, and CurrentFilter starts empty here; LoadRow
            ' and LoadOldRecord later set CurrentFilter to a key filter of their own.
            Company.CurrentFilter = ""
        End Sub

        '
        ' Set Up Display Records
        '
        Public Sub SetUpDisplayRecs()
            ' Examples: RecPerPage=25 gives 25, "all" gives -1, and "abc" gives 1000; an absent
            ' parameter changes nothing. Any change moves back to record 1, because the old start
            ' may not fall on a page of the new size.
            Dim sRecPerPage As String = ew_Get("RecPerPage")
            If sRecPerPage <> "" Then
                If IsNumeric(sRecPerPage) Then
                    DisplayRecs = ew_ConvertToInt(sRecPerPage)
                Else
                    If ew_SameText(sRecPerPage, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 1000 ' Non-numeric, load default
                    End If
                End If
                Company.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                Company.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Advanced search WHERE clause based on QueryString
        '
        Public Function AdvancedSearchWhere() As String
            ' Without search permission no advanced criteria are built and nothing is written back
            ' to storage.
            If Not Security.CanSearch Then Return "" ' Search not allowed
            Dim sWhere As String = ""
            ' Every listed field adds its own condition through BuildSearchSql, each passing False
            ' for multi-value, so the single-value branch there is taken.
            BuildSearchSql(sWhere, Company.Name_Unused, False)
            BuildSearchSql(sWhere, Company.CompanyCode, False)
            BuildSearchSql(sWhere, Company.AgentID, False)
            BuildSearchSql(sWhere, Company.CountryID, False)
            BuildSearchSql(sWhere, Company.CityID, False)
            BuildSearchSql(sWhere, Company.WebSite, False)
            BuildSearchSql(sWhere, Company.zEmail, False)
            BuildSearchSql(sWhere, Company.SenderEmail, False)
            BuildSearchSql(sWhere, Company.SenderName, False)
            BuildSearchSql(sWhere, Company.BCC, False)
            BuildSearchSql(sWhere, Company.HotLine, False)
            BuildSearchSql(sWhere, Company.Phone, False)
            BuildSearchSql(sWhere, Company.Fax, False)
            BuildSearchSql(sWhere, Company.GoogleMap, False)
            BuildSearchSql(sWhere, Company.CreateDate, False)
            BuildSearchSql(sWhere, Company.Address, False)
            BuildSearchSql(sWhere, Company.BestOffers_OfferActivation, False)
            BuildSearchSql(sWhere, Company.UmrahPrice_OfferActivation, False)
            BuildSearchSql(sWhere, Company.GoogleAnalytics, False)
            BuildSearchSql(sWhere, Company.BrawserTitle, False)
            BuildSearchSql(sWhere, Company.MetaKeyword, False)
            BuildSearchSql(sWhere, Company.MetaDescription, False)
            BuildSearchSql(sWhere, Company.Show_The_Travel_System_Website, False)
            BuildSearchSql(sWhere, Company.Special_The_Travel_System_Website, False)
            BuildSearchSql(sWhere, Company.CurrencyID, False)
            BuildSearchSql(sWhere, Company.Views, False)
            BuildSearchSql(sWhere, Company.UserID_Add, False)
            BuildSearchSql(sWhere, Company.Date_Add, False)
            BuildSearchSql(sWhere, Company.UserID_Edit, False)
            BuildSearchSql(sWhere, Company.Date_Edit, False)

            ' Set up search parm
            If sWhere <> "" Then
                ' Only when the combined WHERE text is non-empty are all five search parts of each
                ' field written back to storage; a search that produces no text leaves the stored
                ' criteria untouched.
                SetSearchParm(Company.Name_Unused)
                SetSearchParm(Company.CompanyCode)
                SetSearchParm(Company.AgentID)
                SetSearchParm(Company.CountryID)
                SetSearchParm(Company.CityID)
                SetSearchParm(Company.WebSite)
                SetSearchParm(Company.zEmail)
                SetSearchParm(Company.SenderEmail)
                SetSearchParm(Company.SenderName)
                SetSearchParm(Company.BCC)
                SetSearchParm(Company.HotLine)
                SetSearchParm(Company.Phone)
                SetSearchParm(Company.Fax)
                SetSearchParm(Company.GoogleMap)
                SetSearchParm(Company.CreateDate)
                SetSearchParm(Company.Address)
                SetSearchParm(Company.BestOffers_OfferActivation)
                SetSearchParm(Company.UmrahPrice_OfferActivation)
                SetSearchParm(Company.GoogleAnalytics)
                SetSearchParm(Company.BrawserTitle)
                SetSearchParm(Company.MetaKeyword)
                SetSearchParm(Company.MetaDescription)
                SetSearchParm(Company.Show_The_Travel_System_Website)
                SetSearchParm(Company.Special_The_Travel_System_Website)
                SetSearchParm(Company.CurrencyID)
                SetSearchParm(Company.Views)
                SetSearchParm(Company.UserID_Add)
                SetSearchParm(Company.Date_Add)
                SetSearchParm(Company.UserID_Edit)
                SetSearchParm(Company.Date_Edit)
            End If

            Return sWhere
        End Function

        '
        ' Build search SQL
        '
        Public Sub BuildSearchSql(ByRef Where As String, Fld As cField, MultiValue As Boolean)
            ' The five parts are value, operator, condition, second value and second operator; the
            ' trailing comments give the request-parameter prefix of each.
            Dim FldVal As String = CStr(Fld.AdvancedSearch.SearchValue) ' x_FldVar
            Dim FldOpr As String = Fld.AdvancedSearch.SearchOperator ' z_FldVar
            Dim FldCond As String = Fld.AdvancedSearch.SearchCondition ' v_FldVar
            Dim FldVal2 As String = CStr(Fld.AdvancedSearch.SearchValue2) ' y_FldVar
            Dim FldOpr2 As String = Fld.AdvancedSearch.SearchOperator2 ' w_FldVar
            Dim sWrk As String = ""
            ' Operators are trimmed and upper-cased, and an empty one means equality; for example
            ' " like " becomes "LIKE".
            FldOpr = FldOpr.Trim.ToUpper()
            If FldOpr = "" Then FldOpr = "="
            FldOpr2 = FldOpr2.Trim.ToUpper()
            If FldOpr2 = "" Then FldOpr2 = "="
            ' Multi-value matching survives only when the first operator is LIKE, and also when
            ' the second operator is LIKE if a second value is given.
            If FldOpr <> "LIKE" Then MultiValue = False
            If FldOpr2 <> "LIKE" AndAlso FldVal2 <> "" Then MultiValue = False
            If MultiValue Then
                Dim sWrk1, sWrk2 As String
                ' The second value takes part only when a condition to join it is also present.
                sWrk1 = If(FldVal <> "", ew_GetMultiSearchSql(Fld, FldVal), "") ' Field value 1
                sWrk2 = If(FldVal2 <> "" AndAlso FldCond <> "", ew_GetMultiSearchSql(Fld, FldVal2), "") ' Field value 2
                sWrk = sWrk1 ' Build final SQL
                If sWrk2 <> "" Then
                    ' Example: first part "A", second part "B" and condition "OR" give "(A) OR
                    ' (B)"; an empty first part leaves just "B".
                    sWrk = If(sWrk <> "", "(" & sWrk & ") " & FldCond & " (" & sWrk2 & ")", sWrk2)
                End If
            Else
                ' In the single-value branch, both values are converted first, so boolean and date
                ' input reaches ew_GetSearchSql in a normalised form.
                FldVal = ConvertSearchValue(Fld, FldVal)
                FldVal2 = ConvertSearchValue(Fld, FldVal2)
                sWrk = ew_GetSearchSql(Fld, FldVal, FldOpr, FldCond, FldVal2, FldOpr2)
            End If
            ' The field's condition is appended to the caller's Where, which is passed by
            ' reference and shared across all fields.
            ew_AddFilter(Where, sWrk)
        End Sub

        '
        ' Set Up Search Parameters based on Criteria
        '
        Public Sub SetSearchParm(Fld As cField)
            ' The first two characters of FldVar are dropped to form the storage key suffix, so
            ' FldVar must be at least two characters long. For a FldVar of x_Phone the keys become
            ' x_Phone, z_Phone, v_Phone, y_Phone and w_Phone.
            Dim FldParm As String = Fld.FldVar.Substring(2)
            Company.SetAdvancedSearch("x_" & FldParm, Fld.AdvancedSearch.SearchValue) ' x_FldVar
            Company.SetAdvancedSearch("z_" & FldParm, Fld.AdvancedSearch.SearchOperator) ' z_FldVar
            Company.SetAdvancedSearch("v_" & FldParm, Fld.AdvancedSearch.SearchCondition) ' v_FldVar
            Company.SetAdvancedSearch("y_" & FldParm, Fld.AdvancedSearch.SearchValue2) ' y_FldVar
            Company.SetAdvancedSearch("w_" & FldParm, Fld.AdvancedSearch.SearchOperator2) ' w_FldVar
        End Sub

        '
        ' Get Search Parameters based on Criteria
        '
        Public Sub GetSearchParm(Fld As cField)
            ' The exact inverse of SetSearchParm: the same five keys are read back into the
            ' field's five search parts.
            Dim FldParm As String = Fld.FldVar.Substring(2)
            Fld.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_" & FldParm) ' x_FldVar
            Fld.AdvancedSearch.SearchOperator = Company.GetAdvancedSearch("z_" & FldParm) ' z_FldVar
            Fld.AdvancedSearch.SearchCondition = Company.GetAdvancedSearch("v_" & FldParm) ' v_FldVar
            Fld.AdvancedSearch.SearchValue2 = Company.GetAdvancedSearch("y_" & FldParm) ' y_FldVar
            Fld.AdvancedSearch.SearchOperator2 = Company.GetAdvancedSearch("w_" & FldParm) ' w_FldVar
        End Sub

        '
        ' Convert search value
        '
        Public Function ConvertSearchValue(ByRef Fld As cField, FldVal As String) As String
            ' For a boolean field, "1", "y" and "t" (any case) become "1" and every other
            ' non-empty value becomes "0"; for example, "yes" becomes "0". An empty value is
            ' returned unchanged.
            If Fld.FldDataType = EW_DATATYPE_BOOLEAN Then
                If ew_NotEmpty(FldVal) Then
                    Dim bFldVal As Boolean = (FldVal = "1" OrElse ew_SameText(FldVal, "y") OrElse ew_SameText(FldVal, "t"))
                    Return IIf(bFldVal, "1", "0")
                End If
            ElseIf Fld.FldDataType = EW_DATATYPE_DATE Then
                ' A date is converted from the field's display format by ew_UnformatDateTime;
                ' empty values and other data types pass through unchanged.
                If ew_NotEmpty(FldVal) Then Return ew_UnformatDateTime(FldVal, Fld.FldDateTimeFormat)
            End If
            Return FldVal
        End Function

        '
        ' Reset all search parameters
        '
        Public Sub ResetSearchParms()

            ' Clear search WHERE clause
            SearchWhere = ""
            ' Both the local and the stored WHERE text are cleared before the advanced values, so
            ' neither Page_Main branch can bring the old search back.
            Company.SearchWhere = SearchWhere

            ' Clear advanced search parameters
            ResetAdvancedSearchParms()
        End Sub

        '
        ' Reset advanced search parameters
        '
        Public Sub ResetAdvancedSearchParms()
            ' Only the value keys are cleared; stored operators, conditions and second values
            ' remain, so for example a stored z_Phone operator survives a reset.
            Company.SetAdvancedSearch("x_Name_Unused", "")
            Company.SetAdvancedSearch("x_CompanyCode", "")
            Company.SetAdvancedSearch("x_AgentID", "")
            Company.SetAdvancedSearch("x_CountryID", "")
            Company.SetAdvancedSearch("x_CityID", "")
            Company.SetAdvancedSearch("x_WebSite", "")
            Company.SetAdvancedSearch("x_zEmail", "")
            Company.SetAdvancedSearch("x_SenderEmail", "")
            Company.SetAdvancedSearch("x_SenderName", "")
            Company.SetAdvancedSearch("x_BCC", "")
            Company.SetAdvancedSearch("x_HotLine", "")
            Company.SetAdvancedSearch("x_Phone", "")
            Company.SetAdvancedSearch("x_Fax", "")
            Company.SetAdvancedSearch("x_GoogleMap", "")
            Company.SetAdvancedSearch("x_CreateDate", "")
            Company.SetAdvancedSearch("x_Address", "")
            Company.SetAdvancedSearch("x_BestOffers_OfferActivation", "")
            Company.SetAdvancedSearch("x_UmrahPrice_OfferActivation", "")
            Company.SetAdvancedSearch("x_GoogleAnalytics", "")
            Company.SetAdvancedSearch("x_BrawserTitle", "")
            Company.SetAdvancedSearch("x_MetaKeyword", "")
            Company.SetAdvancedSearch("x_MetaDescription", "")
            Company.SetAdvancedSearch("x_Show_The_Travel_System_Website", "")
            Company.SetAdvancedSearch("x_Special_The_Travel_System_Website", "")
            Company.SetAdvancedSearch("x_CurrencyID", "")
            Company.SetAdvancedSearch("x_Views", "")
            Company.SetAdvancedSearch("x_UserID_Add", "")
            Company.SetAdvancedSearch("x_Date_Add", "")
            Company.SetAdvancedSearch("x_UserID_Edit", "")
            Company.SetAdvancedSearch("x_Date_Edit", "")
        End Sub

        '
        ' Restore all search parameters
        '
        Public Sub RestoreSearchParms()
            ' Decides whether this request is a new search or a return to stored criteria, based
            ' on the values LoadSearchValues read from the query string.
            Dim bRestore As Boolean = True
            ' Any non-empty value from the query string means the user is searching now, so stored
            ' criteria must not overwrite it.
            If ew_NotEmpty(Company.Name_Unused.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.CompanyCode.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.AgentID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.CountryID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.CityID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.WebSite.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.zEmail.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.SenderEmail.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.SenderName.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.BCC.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.HotLine.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Phone.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Fax.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.GoogleMap.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.CreateDate.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Address.AdvancedSearch.SearchValue) Then bRestore = False
            ' For these four flag fields the test is inequality with the field's
            ' GetAdvancedSearch("SearchValue") rather than non-emptiness.
            If Not ew_SameStr(Company.BestOffers_OfferActivation.AdvancedSearch.SearchValue, Company.BestOffers_OfferActivation.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If Not ew_SameStr(Company.UmrahPrice_OfferActivation.AdvancedSearch.SearchValue, Company.UmrahPrice_OfferActivation.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If ew_NotEmpty(Company.GoogleAnalytics.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.BrawserTitle.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.MetaKeyword.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.MetaDescription.AdvancedSearch.SearchValue) Then bRestore = False
            If Not ew_SameStr(Company.Show_The_Travel_System_Website.AdvancedSearch.SearchValue, Company.Show_The_Travel_System_Website.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If Not ew_SameStr(Company.Special_The_Travel_System_Website.AdvancedSearch.SearchValue, Company.Special_The_Travel_System_Website.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If ew_NotEmpty(Company.CurrencyID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Views.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.UserID_Add.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Date_Add.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.UserID_Edit.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(Company.Date_Edit.AdvancedSearch.SearchValue) Then bRestore = False
            ' Page_Main reads RestoreSearch to restart at the first record when a new search
            ' is in force.
            RestoreSearch = bRestore

            ' Restore advanced search values
            If bRestore Then
                ' Restoring overwrites all five search parts of every field with the stored ones,
                ' including the operators just read from the query string.
                GetSearchParm(Company.Name_Unused)
                GetSearchParm(Company.CompanyCode)
                GetSearchParm(Company.AgentID)
                GetSearchParm(Company.CountryID)
                GetSearchParm(Company.CityID)
                GetSearchParm(Company.WebSite)
                GetSearchParm(Company.zEmail)
                GetSearchParm(Company.SenderEmail)
                GetSearchParm(Company.SenderName)
                GetSearchParm(Company.BCC)
                GetSearchParm(Company.HotLine)
                GetSearchParm(Company.Phone)
                GetSearchParm(Company.Fax)
                GetSearchParm(Company.GoogleMap)
                GetSearchParm(Company.CreateDate)
                GetSearchParm(Company.Address)
                GetSearchParm(Company.BestOffers_OfferActivation)
                GetSearchParm(Company.UmrahPrice_OfferActivation)
                GetSearchParm(Company.GoogleAnalytics)
                GetSearchParm(Company.BrawserTitle)
                GetSearchParm(Company.MetaKeyword)
                GetSearchParm(Company.MetaDescription)
                GetSearchParm(Company.Show_The_Travel_System_Website)
                GetSearchParm(Company.Special_The_Travel_System_Website)
                GetSearchParm(Company.CurrencyID)
                GetSearchParm(Company.Views)
                GetSearchParm(Company.UserID_Add)
                GetSearchParm(Company.Date_Add)
                GetSearchParm(Company.UserID_Edit)
                GetSearchParm(Company.Date_Edit)
            End If
        End Sub

        '
        ' Set up Sort parameters
        '
        Public Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' The order field and direction come straight from the query string. Only these
                ' six fields take part, the same six that cmd=resetsort clears.
                Company.CurrentOrder = ew_Get("order")
                Company.CurrentOrderType = ew_Get("ordertype")

                ' Field Name_Unused
                Company.UpdateSort(Company.Name_Unused)

                ' Field CompanyCode
                Company.UpdateSort(Company.CompanyCode)

                ' Field CountryID
                Company.UpdateSort(Company.CountryID)

                ' Field CityID
                Company.UpdateSort(Company.CityID)

                ' Field HotLine
                Company.UpdateSort(Company.HotLine)

                ' Field Phone
                Company.UpdateSort(Company.Phone)
                ' A new order reshuffles the rows, so paging restarts at the first record.
                Company.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Load Sort Order parameters
        '
        Public Sub LoadSortOrder()
            ' With no order in the session, the table's default ORDER BY is adopted, saved to the
            ' session and Name_Unused is marked ascending. When the table default is empty as
            ' well, nothing changes.
            Dim sOrderBy As String = Company.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" Then
                If Company.SqlOrderBy <> "" Then
                    sOrderBy = Company.SqlOrderBy
                    Company.SessionOrderBy = sOrderBy
                    Company.Name_Unused.Sort = "ASC"
                End If
            End If
        End Sub

        '
        ' Reset command
        ' - cmd=reset (Reset search parameters)
        ' - cmd=resetall (Reset search and master/detail parameters)
        ' - cmd=resetsort (Reset sort parameters)
        '
        Public Sub ResetCmd()

            ' Check reset command
            If ew_Get("cmd") <> "" Then
                ' "reset" and "resetall" both clear the search criteria, and "resetsort" clears
                ' the stored order and the six field sort markers.
                Dim sCmd As String = ew_Get("cmd")

                ' Reset search criteria
                If ew_SameText(sCmd, "reset") OrElse ew_SameText(sCmd, "resetall") Then
                    ResetSearchParms()
                End If

                ' Reset sorting order
                If ew_SameText(sCmd, "resetsort") Then
                    Company.SessionOrderBy = ""
                    Company.Name_Unused.Sort = ""
                    Company.CompanyCode.Sort = ""
                    Company.CountryID.Sort = ""
                    Company.CityID.Sort = ""
                    Company.HotLine.Sort = ""
                    Company.Phone.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                ' Any cmd value, including one not recognised above, returns paging to the first
                ' record.
                Company.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up list options
        '
        Public Sub SetupListOptions()

            ' view
            Dim oListOpt As cListOption = ListOptions.Add("view")
            ' Visibility is fixed from permissions at setup; RenderListOptions checks permissions
            ' again before filling a body. All four options sit on the right.
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = (Security.CanView)
            oListOpt.OnLeft = False

            ' edit
            oListOpt = ListOptions.Add("edit")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = (Security.CanEdit)
            oListOpt.OnLeft = False

            ' delete
            oListOpt = ListOptions.Add("delete")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = (Security.CanDelete)
            oListOpt.OnLeft = False

            ' "detail_CompanyDictionary"
            oListOpt = ListOptions.Add("detail_CompanyDictionary")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.AllowList("Company")
            oListOpt.OnLeft = False ' Default to right

            ' Call ListOptions_Load event
            ListOptions_Load()
        End Sub

        '
        ' Render list options
        '
        Public Sub RenderListOptions()
            ' Runs once per row; ViewUrl, EditUrl and DeleteUrl must already hold this row's
            ' values from RenderRow, and CompanyDictionary_Count must come from LoadRowValues for
            ' the same row.
            ListOptions.LoadDefault()

            ' "view"
            Dim oListOpt As cListOption = ListOptions.GetItem("view")
            If (Security.CanView) AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            oListOpt = ListOptions.GetItem("edit")
            If (Security.CanEdit) AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            oListOpt = ListOptions.GetItem("delete")
            If (Security.CanDelete) AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' Set up detail links
            Dim sDetailLnkHtml As String = ""

            ' "detail_CompanyDictionary"
            oListOpt = ListOptions.GetItem("detail_CompanyDictionary")
            If Security.AllowList("CompanyDictionary") Then
                ' The body is built in three steps. First come the caption and count, and the
                ' count replaces "%c" in the DetailCount phrase; for a phrase of "(%c)" and a
                ' count of 3 this gives "(3)". The result is then wrapped in a link to
                ' CompanyDictionarylist.aspx carrying showmaster=Company and the URL-encoded
                ' CompanyID, and an optional edit link is appended last.
                oListOpt.Body = Language.Phrase("DetailLink") & Language.TablePhrase("CompanyDictionary", "TblCaption")
                oListOpt.Body &= "&nbsp;" & Language.Phrase("DetailCount").Replace("%c", Convert.ToString(CompanyDictionary_Count))
                oListOpt.Body = "<a class=""ewRowLink"" href=""CompanyDictionarylist.aspx?showmaster=Company&CompanyID=" & ew_UrlEncode(Convert.ToString(Company.CompanyID.CurrentValue)) & """>" & oListOpt.Body & "</a>"
                sDetailLnkHtml = ""
                ' The detail edit link appears only when detail editing is on and the user may
                ' edit both this table and CompanyDictionary.
                If CompanyDictionary.DetailEdit AndAlso Security.CanEdit AndAlso Security.AllowEdit("CompanyDictionary") Then
                    sDetailLnkHtml &= "<a class=""ewRowLink"" href=""" & Company.GetEditUrl("showdetail=CompanyDictionary") & """>" & Language.Phrase("EditLink") & "</a>&nbsp;"
                End If
                If ew_NotEmpty(sDetailLnkHtml) Then
                    oListOpt.Body &= "<br />" & sDetailLnkHtml
                End If
            End If

            ' The extension hook runs before ListOptions_Rendered, so bodies it changes are
            ' already in place for that event.
            RenderListOptionsExt()
            ListOptions_Rendered()
        End Sub

        '
        ' Render list options extension
        '
        Public Sub RenderListOptionsExt()

        End Sub

        '
        ' Set up starting record based on the number of records per page
        ' and the page number
        '
        Public Sub SetUpStartRec()
            ' A zero page size would divide by zero below, so the start record is left as it is.
            If DisplayRecs = 0 Then
                Return
            End If
            If IsPageRequest() Then ' Validate request
                ' "start" is a record number and wins over "pageno"; both are ignored unless
                ' numeric and unless the request belongs to this page.
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then ' Check for "start" parameter
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    Company.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim PageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' Example with 10 rows a page and 45 records: pageno=3 gives 21; pageno=7
                    ' gives 61, clamped to the last page's first record, 41; pageno=0 gives -9,
                    ' raised to 1.
                    StartRec = (PageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    Company.StartRecordNumber = StartRec
                End If
            End If
            ' The value is read back from Company, so a start number saved on an earlier request
            ' applies when no parameter was given.
            StartRec = Company.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                Company.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                ' Example with 10 rows a page: 45 records and a stored start of 80 give (44 \ 10)
                ' * 10 + 1 = 41. With 0 records, a start of 1 also lands here and gives 1, because
                ' -1 \ 10 truncates to 0.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                Company.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' Example: a start of 23 with 10 rows a page is off the boundary, since 22 Mod 10
                ' = 2, and becomes (22 \ 10) * 10 + 1 = 21.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                Company.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load search values for validation
        '
        Public Sub LoadSearchValues()

            ' Name_Unused
            Company.Name_Unused.AdvancedSearch.SearchValue = ew_Get("x_Name_Unused")
            ' Only the value (x_) and operator (z_) parameters come from the query string; the
            ' condition and second-value parts keep whatever the fields already hold.
            Company.Name_Unused.AdvancedSearch.SearchOperator = ew_Get("z_Name_Unused")

            ' CompanyCode
            Company.CompanyCode.AdvancedSearch.SearchValue = ew_Get("x_CompanyCode")
            Company.CompanyCode.AdvancedSearch.SearchOperator = ew_Get("z_CompanyCode")

            ' AgentID
            Company.AgentID.AdvancedSearch.SearchValue = ew_Get("x_AgentID")
            Company.AgentID.AdvancedSearch.SearchOperator = ew_Get("z_AgentID")

            ' CountryID
            Company.CountryID.AdvancedSearch.SearchValue = ew_Get("x_CountryID")
            Company.CountryID.AdvancedSearch.SearchOperator = ew_Get("z_CountryID")

            ' CityID
            Company.CityID.AdvancedSearch.SearchValue = ew_Get("x_CityID")
            Company.CityID.AdvancedSearch.SearchOperator = ew_Get("z_CityID")

            ' WebSite
            Company.WebSite.AdvancedSearch.SearchValue = ew_Get("x_WebSite")
            Company.WebSite.AdvancedSearch.SearchOperator = ew_Get("z_WebSite")

            ' Email
            Company.zEmail.AdvancedSearch.SearchValue = ew_Get("x_zEmail")
            Company.zEmail.AdvancedSearch.SearchOperator = ew_Get("z_zEmail")

            ' SenderEmail
            Company.SenderEmail.AdvancedSearch.SearchValue = ew_Get("x_SenderEmail")
            Company.SenderEmail.AdvancedSearch.SearchOperator = ew_Get("z_SenderEmail")

            ' SenderName
            Company.SenderName.AdvancedSearch.SearchValue = ew_Get("x_SenderName")
            Company.SenderName.AdvancedSearch.SearchOperator = ew_Get("z_SenderName")

            ' BCC
            Company.BCC.AdvancedSearch.SearchValue = ew_Get("x_BCC")
            Company.BCC.AdvancedSearch.SearchOperator = ew_Get("z_BCC")

            ' HotLine
            Company.HotLine.AdvancedSearch.SearchValue = ew_Get("x_HotLine")
            Company.HotLine.AdvancedSearch.SearchOperator = ew_Get("z_HotLine")

            ' Phone
            Company.Phone.AdvancedSearch.SearchValue = ew_Get("x_Phone")
            Company.Phone.AdvancedSearch.SearchOperator = ew_Get("z_Phone")

            ' Fax
            Company.Fax.AdvancedSearch.SearchValue = ew_Get("x_Fax")
            Company.Fax.AdvancedSearch.SearchOperator = ew_Get("z_Fax")

            ' GoogleMap
            Company.GoogleMap.AdvancedSearch.SearchValue = ew_Get("x_GoogleMap")
            Company.GoogleMap.AdvancedSearch.SearchOperator = ew_Get("z_GoogleMap")

            ' CreateDate
            Company.CreateDate.AdvancedSearch.SearchValue = ew_Get("x_CreateDate")
            Company.CreateDate.AdvancedSearch.SearchOperator = ew_Get("z_CreateDate")

            ' Address
            Company.Address.AdvancedSearch.SearchValue = ew_Get("x_Address")
            Company.Address.AdvancedSearch.SearchOperator = ew_Get("z_Address")

            ' BestOffers_OfferActivation
            Company.BestOffers_OfferActivation.AdvancedSearch.SearchValue = ew_Get("x_BestOffers_OfferActivation")
            Company.BestOffers_OfferActivation.AdvancedSearch.SearchOperator = ew_Get("z_BestOffers_OfferActivation")

            ' UmrahPrice_OfferActivation
            Company.UmrahPrice_OfferActivation.AdvancedSearch.SearchValue = ew_Get("x_UmrahPrice_OfferActivation")
            Company.UmrahPrice_OfferActivation.AdvancedSearch.SearchOperator = ew_Get("z_UmrahPrice_OfferActivation")

            ' GoogleAnalytics
            Company.GoogleAnalytics.AdvancedSearch.SearchValue = ew_Get("x_GoogleAnalytics")
            Company.GoogleAnalytics.AdvancedSearch.SearchOperator = ew_Get("z_GoogleAnalytics")

            ' BrawserTitle
            Company.BrawserTitle.AdvancedSearch.SearchValue = ew_Get("x_BrawserTitle")
            Company.BrawserTitle.AdvancedSearch.SearchOperator = ew_Get("z_BrawserTitle")

            ' MetaKeyword
            Company.MetaKeyword.AdvancedSearch.SearchValue = ew_Get("x_MetaKeyword")
            Company.MetaKeyword.AdvancedSearch.SearchOperator = ew_Get("z_MetaKeyword")

            ' MetaDescription
            Company.MetaDescription.AdvancedSearch.SearchValue = ew_Get("x_MetaDescription")
            Company.MetaDescription.AdvancedSearch.SearchOperator = ew_Get("z_MetaDescription")

            ' Show_The_Travel_System_Website
            Company.Show_The_Travel_System_Website.AdvancedSearch.SearchValue = ew_Get("x_Show_The_Travel_System_Website")
            Company.Show_The_Travel_System_Website.AdvancedSearch.SearchOperator = ew_Get("z_Show_The_Travel_System_Website")

            ' Special_The_Travel_System_Website
            Company.Special_The_Travel_System_Website.AdvancedSearch.SearchValue = ew_Get("x_Special_The_Travel_System_Website")
            Company.Special_The_Travel_System_Website.AdvancedSearch.SearchOperator = ew_Get("z_Special_The_Travel_System_Website")

            ' CurrencyID
            Company.CurrencyID.AdvancedSearch.SearchValue = ew_Get("x_CurrencyID")
            Company.CurrencyID.AdvancedSearch.SearchOperator = ew_Get("z_CurrencyID")

            ' Views
            Company.Views.AdvancedSearch.SearchValue = ew_Get("x_Views")
            Company.Views.AdvancedSearch.SearchOperator = ew_Get("z_Views")

            ' UserID_Add
            Company.UserID_Add.AdvancedSearch.SearchValue = ew_Get("x_UserID_Add")
            Company.UserID_Add.AdvancedSearch.SearchOperator = ew_Get("z_UserID_Add")

            ' Date_Add
            Company.Date_Add.AdvancedSearch.SearchValue = ew_Get("x_Date_Add")
            Company.Date_Add.AdvancedSearch.SearchOperator = ew_Get("z_Date_Add")

            ' UserID_Edit
            Company.UserID_Edit.AdvancedSearch.SearchValue = ew_Get("x_UserID_Edit")
            Company.UserID_Edit.AdvancedSearch.SearchOperator = ew_Get("z_UserID_Edit")

            ' Date_Edit
            Company.Date_Edit.AdvancedSearch.SearchValue = ew_Get("x_Date_Edit")
            Company.Date_Edit.AdvancedSearch.SearchOperator = ew_Get("z_Date_Edit")
        End Sub

        ' -------------------------------------------------------------------------------
        ' Function LoadRecordset
        ' - Load recordset
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            Company.Recordset_Selecting(Company.CurrentFilter)

            ' Load list page SQL
            Dim sSql As String = Company.ListSQL

            ' Get record count first
            TotalRecs = -1
            Try
                Dim sCntSql As String = Company.SelectCountSQL
                If EW_DEBUG_ENABLED Then ew_SetDebugMsg(sCntSql)
                ' Any failure of the count query, including a result CInt cannot convert, leaves
                ' TotalRecs at -1 and triggers the fallback count below.
                TotalRecs = CInt(Conn.ExecuteScalar(sCntSql))
            Catch
                TotalRecs = -1
            End Try
            ' The list reader is opened on ListSQL whether or not the count succeeded.
            Dim drRs As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)

            ' Get record count
            If TotalRecs < 0 AndAlso drRs IsNot Nothing AndAlso drRs.HasRows Then
                ' The fallback counts by reading every row, which uses up the reader, so it is
                ' closed and reopened on the same SQL before being returned. When the reader has
                ' no rows, TotalRecs stays -1.
                TotalRecs = 0
                Do While drRs.Read
                    TotalRecs += 1
                Loop
                drRs.Close()
                drRs = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            Company.Recordset_Selected(drRs)

            ' The returned reader is not closed here; whoever receives it must close it.
            Return drRs
        End Function

        ' -------------------------------------------------------------------------------
        ' Function LoadRow
        ' - Load row based on key values
        Public Function LoadRow() As Boolean
            Dim drRow As System.Data.SqlClient.SqlDataReader = Nothing

            ' Call Row Selecting event
            Dim sFilter As String = Company.KeyFilter
            ' The key filter is passed to Row_Selecting before it becomes CurrentFilter and is
            ' turned into SQL.
            Company.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Company.CurrentFilter = sFilter
            Dim sSql As String = Company.SQL
            Try
                ' The Finally block closes the temporary reader on every path, including the early
                ' False return when no row matches.
                drRow = Conn.GetTempDataReader(sSql)
                If Not drRow.Read Then
                    Return False
                End If
                LoadRowValues(drRow)
                Return True
            Catch
                ' With debugging enabled the exception propagates; otherwise a failure looks the
                ' same as a missing row.
                If EW_DEBUG_ENABLED Then Throw
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' -------------------------------------------------------------------------------
        ' LoadRowValues
        ' - Load row values from datareader
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves the fields and the detail count unchanged.
            If dr Is Nothing Then Return
            ' The reader must already be positioned on a row; both callers call Read first.
            ' Row_Selected sees the row before any field is filled from it.
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row_Selected event
            Company.Row_Selected(row)
            Company.CompanyID.DbValue = row("CompanyID")
            Company.Name_Unused.DbValue = row("Name_Unused")
            Company.CompanyCode.DbValue = row("CompanyCode")
            Company.AgentID.DbValue = row("AgentID")
            Company.CountryID.DbValue = row("CountryID")
            Company.CityID.DbValue = row("CityID")
            Company.CompanyLogo.Upload.DbValue = row("CompanyLogo")
            Company.WebSite.DbValue = row("WebSite")
            Company.zEmail.DbValue = row("Email")
            Company.SenderEmail.DbValue = row("SenderEmail")
            Company.SenderName.DbValue = row("SenderName")
            Company.BCC.DbValue = row("BCC")
            Company.HotLine.DbValue = row("HotLine")
            Company.Phone.DbValue = row("Phone")
            Company.Fax.DbValue = row("Fax")
            Company.GoogleMap.DbValue = row("GoogleMap")
            Company.CreateDate.DbValue = row("CreateDate")
            Company.Address.DbValue = row("Address")
            ' Bit columns are stored as the strings "1" and "0", which is what RenderRow compares
            ' against when choosing the display caption.
            Company.BestOffers_OfferActivation.DbValue = IIf(ew_ConvertToBool(row("BestOffers_OfferActivation")), "1", "0")
            Company.UmrahPrice_OfferActivation.DbValue = IIf(ew_ConvertToBool(row("UmrahPrice_OfferActivation")), "1", "0")
            Company.GoogleAnalytics.DbValue = row("GoogleAnalytics")
            Company.BookingConditions.DbValue = row("BookingConditions")
            Company.FlightDepartueMinDay.DbValue = row("FlightDepartueMinDay")
            Company.BrawserTitle.DbValue = row("BrawserTitle")
            Company.MetaKeyword.DbValue = row("MetaKeyword")
            Company.MetaDescription.DbValue = row("MetaDescription")
            Company.Photo.Upload.DbValue = row("Photo")
            Company.Code.DbValue = row("Code")
            Company.Show_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Show_The_Travel_System_Website")), "1", "0")
            Company.Special_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Special_The_Travel_System_Website")), "1", "0")
            Company.CurrencyID.DbValue = row("CurrencyID")
            Company.Views.DbValue = row("Views")
            Company.UserID_Add.DbValue = row("UserID_Add")
            Company.Date_Add.DbValue = row("Date_Add")
            Company.UserID_Edit.DbValue = row("UserID_Edit")
            Company.Date_Edit.DbValue = row("Date_Edit")

            ' Get detail count from CompanyDictionary
            Dim sFilter As String = CompanyDictionary.SqlDetailFilter_Company
            ' The @CompanyID@ placeholder in the detail filter is replaced with this row's key
            ' after ew_AdjustSql, so the count that follows covers only this company's
            ' CompanyDictionary rows.
            sFilter = sFilter.Replace("@CompanyID@", ew_AdjustSql(Company.CompanyID.DbValue)) ' Replace key value
            CompanyDictionary.CurrentMasterTable = "" ' Clear master table first
            CompanyDictionary_Count = CompanyDictionary.LoadRecordCount(sFilter)
        End Sub

        ' -------------------------------------------------------------------------------
        ' Function LoadOldRecord
        ' - Load old record
        Public Function LoadOldRecord() As Boolean
            ' The key comes from Company.GetKey. An empty key returns False with OldRecordset set
            ' to Nothing and no query run.
            Dim bLoadOldRecord As Boolean = True

            ' Load key values from Session
            If ew_NotEmpty(Company.GetKey("CompanyID")) Then
                Company.CompanyID.CurrentValue = Company.GetKey("CompanyID")
            Else
                bLoadOldRecord = False
            End If
            If bLoadOldRecord Then
                Company.CurrentFilter = Company.KeyFilter
                Dim sSql As String = Company.SQL
                ' The record is fetched through the key filter, and the field values are loaded
                ' only when a row is actually read.
                OldRecordset = Conn.GetTempDataReader(sSql)
                If Not (OldRecordset Is Nothing) AndAlso OldRecordset.Read() Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bLoadOldRecord
        End Function

        ' -------------------------------------------------------------------------------
        ' RenderRow
        ' - Render row values based on field settings
        Public Sub RenderRow()

            ' The row URLs are read from Company here, after the row has been loaded, so they
            ' reflect this row's key; RenderListOptions uses them afterwards.
            ViewUrl = Company.ViewUrl
            EditUrl = Company.EditUrl
            InlineEditUrl = Company.InlineEditUrl
            CopyUrl = Company.CopyUrl
            InlineCopyUrl = Company.InlineCopyUrl
            DeleteUrl = Company.DeleteUrl

            ' Row render event
            Company.Row_Rendering()

            ' Common render codes for all row types
            Company.Photo.CellCssStyle = "white-space: nowrap;"
            Company.Code.CellCssStyle = "white-space: nowrap;"

            ' Render view codes
            If Company.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' Name_Unused
                Company.Name_Unused.ViewValue = Company.Name_Unused.CurrentValue
                Company.Name_Unused.ViewCustomAttributes = ""

                ' CompanyCode
                Company.CompanyCode.ViewValue = Company.CompanyCode.CurrentValue
                Company.CompanyCode.ViewCustomAttributes = ""

                ' AgentID
                If ew_NotEmpty(Company.AgentID.CurrentValue) Then
                    ' Every lookup follows one pattern. It builds a single-condition WHERE from
                    ' the key, opens a temporary reader, and shows the first row's display column.
                    ' When no row matches it falls back to the raw key, and it closes the reader
                    ' before the next lookup. An empty key shows DBNull.
                    sFilterWrk = "[AgentID] = " & ew_AdjustSql(Company.AgentID.CurrentValue)
                    sSqlWrk = "SELECT [AgentName_Unused] FROM [dbo].[Agents]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.AgentID.ViewValue = drWrk("AgentName_Unused")
                    Else
                        Company.AgentID.ViewValue = Company.AgentID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.AgentID.ViewValue = DBNull.Value
                End If
                Company.AgentID.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Company.CountryID.CurrentValue) Then
                    sFilterWrk = "dbo.Country.CountryID = " & ew_AdjustSql(Company.CountryID.CurrentValue)
                    ' The country name is found through a join with Agents, so a country matches
                    ' only when some agent references it; when several agents do, the first row
                    ' read supplies the name.
                    sSqlWrk = "SELECT dbo.Country.Name_Unused AS [Name_Unused] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CountryID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CountryID.ViewValue = Company.CountryID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CountryID.ViewValue = DBNull.Value
                End If
                Company.CountryID.ViewCustomAttributes = ""

                ' CityID
                If ew_NotEmpty(Company.CityID.CurrentValue) Then
                    sFilterWrk = "[CityID] = " & ew_AdjustSql(Company.CityID.CurrentValue)
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[City]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CityID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CityID.ViewValue = Company.CityID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CityID.ViewValue = DBNull.Value
                End If
                Company.CityID.ViewCustomAttributes = ""

                ' CompanyLogo
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    ' The logo's view value is the stored upload value, or empty text when the
                    ' column is DBNull.
                    Company.CompanyLogo.ViewValue = Company.CompanyLogo.Upload.DbValue
                Else
                    Company.CompanyLogo.ViewValue = ""
                End If
                Company.CompanyLogo.ViewCustomAttributes = ""

                ' WebSite
                Company.WebSite.ViewValue = Company.WebSite.CurrentValue
                Company.WebSite.ViewCustomAttributes = ""

                ' Email
                Company.zEmail.ViewValue = Company.zEmail.CurrentValue
                Company.zEmail.ViewCustomAttributes = ""

                ' SenderEmail
                Company.SenderEmail.ViewValue = Company.SenderEmail.CurrentValue
                Company.SenderEmail.ViewCustomAttributes = ""

                ' SenderName
                Company.SenderName.ViewValue = Company.SenderName.CurrentValue
                Company.SenderName.ViewCustomAttributes = ""

                ' BCC
                Company.BCC.ViewValue = Company.BCC.CurrentValue
                Company.BCC.ViewCustomAttributes = ""

                ' HotLine
                Company.HotLine.ViewValue = Company.HotLine.CurrentValue
                Company.HotLine.ViewCustomAttributes = ""

                ' Phone
                Company.Phone.ViewValue = Company.Phone.CurrentValue
                Company.Phone.ViewCustomAttributes = ""

                ' Fax
                Company.Fax.ViewValue = Company.Fax.CurrentValue
                Company.Fax.ViewCustomAttributes = ""

                ' GoogleMap
                Company.GoogleMap.ViewValue = Company.GoogleMap.CurrentValue
                Company.GoogleMap.ViewCustomAttributes = ""

                ' CreateDate
                Company.CreateDate.ViewValue = Company.CreateDate.CurrentValue
                Company.CreateDate.ViewValue = ew_FormatDateTime(Company.CreateDate.ViewValue, 7)
                Company.CreateDate.ViewCustomAttributes = ""

                ' BestOffers_OfferActivation
                If Convert.ToString(Company.BestOffers_OfferActivation.CurrentValue) = "1" Then
                    ' A value of "1" shows tag caption 1 and anything else, including empty, shows
                    ' tag caption 2; "Y" and "N" are used when the caption is empty. The same rule
                    ' applies to the three other flag fields below.
                    Company.BestOffers_OfferActivation.ViewValue = IIf(Company.BestOffers_OfferActivation.FldTagCaption(1) <> "", Company.BestOffers_OfferActivation.FldTagCaption(1), "Y")
                Else
                    Company.BestOffers_OfferActivation.ViewValue = IIf(Company.BestOffers_OfferActivation.FldTagCaption(2) <> "", Company.BestOffers_OfferActivation.FldTagCaption(2), "N")
                End If
                Company.BestOffers_OfferActivation.ViewCustomAttributes = ""

                ' UmrahPrice_OfferActivation
                If Convert.ToString(Company.UmrahPrice_OfferActivation.CurrentValue) = "1" Then
                    Company.UmrahPrice_OfferActivation.ViewValue = IIf(Company.UmrahPrice_OfferActivation.FldTagCaption(1) <> "", Company.UmrahPrice_OfferActivation.FldTagCaption(1), "Y")
                Else
                    Company.UmrahPrice_OfferActivation.ViewValue = IIf(Company.UmrahPrice_OfferActivation.FldTagCaption(2) <> "", Company.UmrahPrice_OfferActivation.FldTagCaption(2), "N")
                End If
                Company.UmrahPrice_OfferActivation.ViewCustomAttributes = ""

                ' BrawserTitle
                Company.BrawserTitle.ViewValue = Company.BrawserTitle.CurrentValue
                Company.BrawserTitle.ViewCustomAttributes = ""

                ' MetaKeyword
                Company.MetaKeyword.ViewValue = Company.MetaKeyword.CurrentValue
                Company.MetaKeyword.ViewCustomAttributes = ""

                ' Show_The_Travel_System_Website
                If Convert.ToString(Company.Show_The_Travel_System_Website.CurrentValue) = "1" Then
                    Company.Show_The_Travel_System_Website.ViewValue = IIf(Company.Show_The_Travel_System_Website.FldTagCaption(1) <> "", Company.Show_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Company.Show_The_Travel_System_Website.ViewValue = IIf(Company.Show_The_Travel_System_Website.FldTagCaption(2) <> "", Company.Show_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Company.Show_The_Travel_System_Website.ViewCustomAttributes = ""

                ' Special_The_Travel_System_Website
                If Convert.ToString(Company.Special_The_Travel_System_Website.CurrentValue) = "1" Then
                    Company.Special_The_Travel_System_Website.ViewValue = IIf(Company.Special_The_Travel_System_Website.FldTagCaption(1) <> "", Company.Special_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Company.Special_The_Travel_System_Website.ViewValue = IIf(Company.Special_The_Travel_System_Website.FldTagCaption(2) <> "", Company.Special_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Company.Special_The_Travel_System_Website.ViewCustomAttributes = ""

                ' CurrencyID
                If ew_NotEmpty(Company.CurrencyID.CurrentValue) Then
                    sFilterWrk = "[CurrencyID] = " & ew_AdjustSql(Company.CurrencyID.CurrentValue)
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Currency]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CurrencyID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CurrencyID.ViewValue = Company.CurrencyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CurrencyID.ViewValue = DBNull.Value
                End If
                Company.CurrencyID.ViewCustomAttributes = ""

                ' Views
                Company.Views.ViewValue = Company.Views.CurrentValue
                Company.Views.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Company.UserID_Add.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Company.UserID_Add.CurrentValue)
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Company.UserID_Add.ViewValue = Company.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.UserID_Add.ViewValue = DBNull.Value
                End If
                Company.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Company.Date_Add.ViewValue = Company.Date_Add.CurrentValue
                Company.Date_Add.ViewValue = ew_FormatDateTime(Company.Date_Add.ViewValue, 11)
                Company.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Company.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Company.UserID_Edit.CurrentValue)
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Company.UserID_Edit.ViewValue = Company.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.UserID_Edit.ViewValue = DBNull.Value
                End If
                Company.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Company.Date_Edit.ViewValue = Company.Date_Edit.CurrentValue
                Company.Date_Edit.ViewValue = ew_FormatDateTime(Company.Date_Edit.ViewValue, 11)
                Company.Date_Edit.ViewCustomAttributes = ""

                ' Name_Unused
                Company.Name_Unused.LinkCustomAttributes = ""
                ' Name_Unused links to the WebSite value, using its view value or else its raw
                ' value, and opens in a new window. During an export the link becomes a full URL,
                ' and a DBNull WebSite gives no link.
                If Not IsDBNull(Company.WebSite.CurrentValue) Then
                    Company.Name_Unused.HrefValue = IIf(ew_NotEmpty(Company.WebSite.ViewValue), Convert.ToString(Company.WebSite.ViewValue), Convert.ToString(Company.WebSite.CurrentValue)) ' Add prefix/suffix
                    Company.Name_Unused.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.Name_Unused.HrefValue = ew_ConvertFullUrl(Convert.ToString(Company.Name_Unused.HrefValue))
                Else
                    Company.Name_Unused.HrefValue = ""
                End If
                Company.Name_Unused.TooltipValue = ""

                ' CompanyCode
                Company.CompanyCode.LinkCustomAttributes = ""
                If Not IsDBNull(Company.zEmail.CurrentValue) Then
                    ' CompanyCode links to a mailto address built from zEmail in the same way, and
                    ' a DBNull zEmail gives no link.
                    Company.CompanyCode.HrefValue = "mailto:" & IIf(ew_NotEmpty(Company.zEmail.ViewValue), Convert.ToString(Company.zEmail.ViewValue), Convert.ToString(Company.zEmail.CurrentValue)) ' Add prefix/suffix
                    Company.CompanyCode.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.CompanyCode.HrefValue = ew_ConvertFullUrl(Convert.ToString(Company.CompanyCode.HrefValue))
                Else
                    Company.CompanyCode.HrefValue = ""
                End If
                Company.CompanyCode.TooltipValue = ""

                ' CountryID
                Company.CountryID.LinkCustomAttributes = ""
                ' The remaining list columns get no link and no tooltip.
                Company.CountryID.HrefValue = ""
                Company.CountryID.TooltipValue = ""

                ' CityID
                Company.CityID.LinkCustomAttributes = ""
                Company.CityID.HrefValue = ""
                Company.CityID.TooltipValue = ""

                ' HotLine
                Company.HotLine.LinkCustomAttributes = ""
                Company.HotLine.HrefValue = ""
                Company.HotLine.TooltipValue = ""

                ' Phone
                Company.Phone.LinkCustomAttributes = ""
                Company.Phone.HrefValue = ""
                Company.Phone.TooltipValue = ""

            ElseIf Company.RowType = EW_ROWTYPE_SEARCH Then ' Search row

                ' Name_Unused
                Company.Name_Unused.EditCustomAttributes = ""
                ' Text search values are HTML-encoded before being put back into the search
                ' inputs.
                Company.Name_Unused.EditValue = ew_HtmlEncode(Company.Name_Unused.AdvancedSearch.SearchValue)

                ' CompanyCode
                Company.CompanyCode.EditCustomAttributes = ""
                Company.CompanyCode.EditValue = ew_HtmlEncode(Company.CompanyCode.AdvancedSearch.SearchValue)

                ' CountryID
                Company.CountryID.EditCustomAttributes = ""
                Dim lCountryID As Long
                ' The dropdown is pre-filtered to the currently selected id only. Long.TryParse
                ' lets only a number into the SQL: "12" gives "dbo.Country.CountryID = 12", while
                ' an empty value or "12a" gives "0=1", which leaves only the placeholder.
                If Convert.ToString(Company.CountryID.AdvancedSearch.SearchValue) = "" Then
                    sFilterWrk = "0=1"
                ElseIf Long.TryParse(Convert.ToString(Company.CountryID.AdvancedSearch.SearchValue), lCountryID) Then
                    sFilterWrk = "dbo.Country.CountryID = " & lCountryID.ToString()
                Else
                    sFilterWrk = "0=1"
                End If
                sSqlWrk = "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                sSqlWrk &= " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
                alwrk = Conn.GetRows(sSqlWrk)
                ' The placeholder row uses positional keys, "0" for the id and "1" for the display
                ' text, matching the column order of the SELECT; the city placeholder below also
                ' carries an empty entry under key "2".
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary())
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Company.CountryID.EditValue = alwrk

                ' CityID
                Company.CityID.EditCustomAttributes = ""
                Dim lCityID As Long
                If Convert.ToString(Company.CityID.AdvancedSearch.SearchValue) = "" Then
                    sFilterWrk = "0=1"
                ElseIf Long.TryParse(Convert.ToString(Company.CityID.AdvancedSearch.SearchValue), lCityID) Then
                    sFilterWrk = "[CityID] = " & lCityID.ToString()
                Else
                    sFilterWrk = "0=1"
                End If
                sSqlWrk = "SELECT [CityID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], [CountryID] AS [SelectFilterFld] FROM [dbo].[City]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary())
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("2", "")
                Company.CityID.EditValue = alwrk

                ' HotLine
                Company.HotLine.EditCustomAttributes = ""
                Company.HotLine.EditValue = ew_HtmlEncode(Company.HotLine.AdvancedSearch.SearchValue)

                ' Phone
                Company.Phone.EditCustomAttributes = ""
                Company.Phone.EditValue = ew_HtmlEncode(Company.Phone.AdvancedSearch.SearchValue)
            End If

            ' Set up field titles for Add / Edit / Search row
            If (Company.RowType = EW_ROWTYPE_ADD OrElse Company.RowType = EW_ROWTYPE_EDIT OrElse Company.RowType = EW_ROWTYPE_SEARCH) Then
                ' Field titles are set up only for add, edit and search rows, not for view rows.
                Company.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Company.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Aggregate-init rows skip the Row_Rendered event.
                Company.Row_Rendered()
            End If
        End Sub

        '
        ' Validate search
        '
        Public Function ValidateSearch() As Boolean

            ' Initialize
            gsSearchError = ""
            Dim sFormCustomError As String
            ' gsSearchError was just cleared, so bValid starts True and the result depends only on
            ' Form_CustomValidate. Its message is appended to gsSearchError, which Page_Main turns
            ' into a failure message.
            Dim bValid As Boolean = ew_Empty(gsSearchError)
            sFormCustomError = ""
            bValid = bValid AndAlso Form_CustomValidate(sFormCustomError)

            ' Set up custom error message
            ew_AddMessage(gsSearchError, sFormCustomError)
            Return bValid
        End Function

        '
        ' Load advanced search
        '
        Public Sub LoadAdvancedSearch()
            ' Only the stored values (x_ keys) are loaded back into the fields; unlike
            ' GetSearchParm, operators, conditions and second values are not restored here.
            Company.Name_Unused.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Name_Unused")
            Company.CompanyCode.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_CompanyCode")
            Company.AgentID.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_AgentID")
            Company.CountryID.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_CountryID")
            Company.CityID.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_CityID")
            Company.WebSite.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_WebSite")
            Company.zEmail.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_zEmail")
            Company.SenderEmail.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_SenderEmail")
            Company.SenderName.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_SenderName")
            Company.BCC.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_BCC")
            Company.HotLine.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_HotLine")
            Company.Phone.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Phone")
            Company.Fax.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Fax")
            Company.GoogleMap.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_GoogleMap")
            Company.CreateDate.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_CreateDate")
            Company.Address.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Address")
            Company.BestOffers_OfferActivation.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_BestOffers_OfferActivation")
            Company.UmrahPrice_OfferActivation.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_UmrahPrice_OfferActivation")
            Company.GoogleAnalytics.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_GoogleAnalytics")
            Company.BrawserTitle.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_BrawserTitle")
            Company.MetaKeyword.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_MetaKeyword")
            Company.MetaDescription.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_MetaDescription")
            Company.Show_The_Travel_System_Website.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Show_The_Travel_System_Website")
            Company.Special_The_Travel_System_Website.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Special_The_Travel_System_Website")
            Company.CurrencyID.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_CurrencyID")
            Company.Views.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Views")
            Company.UserID_Add.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_UserID_Add")
            Company.Date_Add.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Date_Add")
            Company.UserID_Edit.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_UserID_Edit")
            Company.Date_Edit.AdvancedSearch.SearchValue = Company.GetAdvancedSearch("x_Date_Edit")
        End Sub

        '
        ' Set up export options
        '
        Public Sub SetupExportOptions()

            ' Printer friendly
            Dim oListOpt As cListOption = ExportOptions.Add("print")
            ' Printer-friendly is the only export option made visible; the other formats and
            ' e-mail are added but hidden.
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Export to Excel
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False

            ' Export to Word
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False

            ' Export to Html
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False

            ' Export to Xml
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False

            ' Export to Csv
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False

            ' Export to Pdf
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False

            ' Export to Email
            oListOpt = ExportOptions.Add("email")
            ' The e-mail option calls ew_EmailDialogShow in the browser with the fCompanylist form
            ' instead of following a URL.
            oListOpt.Body = "<a name=""emf_Company"" id=""emf_Company"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_Company',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fCompanylist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export
            If ew_NotEmpty(Company.Export) OrElse ew_NotEmpty(Company.CurrentAction) Then
                ' This hides export links for any current action, which is broader than
                ' Page_Main's check for grid add and grid edit only.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        '
        ' Export PDF
        '
        Public Sub ExportPDF(html As String)
            ' Delete temp image files
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        '
        ' Page Load event
        '
        Public Sub Page_Load()
        End Sub

        '
        ' Page Unload event
        '
        Public Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting event
        '
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        '
        ' Message Showing event
        ' type = ""|"success"|"failure"|"warning"
        '
        Public Sub Message_Showing(ByRef msg As String, [type] As String)
        End Sub

        '
        ' Page Data Rendering event
        '
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        '
        ' Page Data Rendered event
        '
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        '
        ' Form Custom Validate event
        '
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

        '
        ' ListOptions Load event
        '
        Public Sub ListOptions_Load()
        End Sub

        '
        ' ListOptions Rendered event
        '
        Public Sub ListOptions_Rendered()
        End Sub

    End Class

End Class
