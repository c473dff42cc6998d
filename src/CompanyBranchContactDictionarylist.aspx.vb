''' <summary>
''' Page shell for the contact dictionary of a company branch (detail of CompanyBranch). The work is
''' done by the nested cCompanyBranchContactDictionary_list, created in Page_Load and disposed in
''' Page_Unload.
''' </summary>
Public Class CompanyBranchContactDictionarylist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The page object that does the list work. Page_Load assigns it before anything else runs, and
    ''' Page_Unload disposes it only when the assignment happened.
    ''' </summary>
    Public CompanyBranchContactDictionary_list As cCompanyBranchContactDictionary_list
    Public gsMasterReturnUrl As String
    Protected MasterTable_CompanyBranch As CompanyBranchmaster

    '
    ' Page Load event
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        ' The constructor must run before Page_Init. It places the language, table and connection
        ' objects on the parent page, and the security checks in Page_Init and the queries in
        ' Page_Main use them.
        CompanyBranchContactDictionary_list = New cCompanyBranchContactDictionary_list(Me)
        CurrentPage = CompanyBranchContactDictionary_list
        CompanyBranchContactDictionary_list.Page_Init()
        ' Output is buffered, so Page_Terminate can still call Response.Clear and redirect after
        ' ew_Header or other code has written to the response.
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main does not read the detail rows. It leaves the action, master key, sort, page
        ' size and list filter in the table object and the session, and LoadRecordset later builds
        ' its query from them.
        CompanyBranchContactDictionary_list.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        ' Dispose runs Page_Terminate with an empty URL, so the connection and table objects are
        ' closed without a redirect. The check covers a request where Page_Load never assigned the
        ' object.
        If CompanyBranchContactDictionary_list IsNot Nothing Then CompanyBranchContactDictionary_list.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cCompanyBranchContactDictionary_list
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Cache of the LanguageID lookup rows. Languages fills it on its first call, and every
        ''' later rendered row of the same request reuses it, so the lookup query runs at most once
        ''' per page object.
        ''' </summary>
        Private alLanguages As ArrayList

        ''' <summary>
        ''' The constructor builds the URLs. AddUrl is a bare page name, while the grid and print
        ''' URLs are built on PageUrl.
        ''' </summary>
        Public AddUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Rows per page. It holds -1 for "all", and SetUpStartRec does nothing when it is 0.
        ''' Page_Main first sets it to 20, then replaces it with the session value kept in
        ''' RecordsPerPage.
        ''' </summary>
        Public DisplayRecs As Integer
        ''' <summary>
        ''' StartRec is the 1-based number of the first row on the page. TotalRecs is set by
        ''' LoadRecordset and stays -1 when the count query fails and the reader has no rows.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        ''' <summary>
        ''' SetUpMasterParms copies the table's MasterFilter into both fields. DbMasterFilter
        ''' selects the CompanyBranch record, and DbDetailFilter limits the contact rows to that
        ''' branch.
        ''' </summary>
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        ''' <summary>
        ''' True only when DbMasterFilter matched at least one CompanyBranch row in Page_Main.
        ''' </summary>
        Public MasterRecordExists As Boolean
        Public ListOptions As cListOptions ' List options
        Public ExportOptions As cListOptions ' Export options
        Public MultiSelectKey As String = ""
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        '
        ' Page Message
        '
        Public Property Message As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(value As String)
                ' The setter appends instead of replacing. It reads the text already in the
                ' session, joins the new value to it with ew_AddMessage and stores the result.
                ' Several assignments in one request, or across requests, pile up until
                ' ShowMessage writes them out and clears them.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, value)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Uses the same append-to-session pattern as Message, under its own session key.
        ''' GridInsert, GridUpdate, AddRow, EditRow and ValidRowIndexes all report errors through
        ''' it.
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
            ' Each of the three kinds follows the same steps. It is read from the session, passed
            ' to Message_Showing (which may rewrite it by reference), written with its own CSS
            ' class, and then cleared, so each message is shown only once.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            sMessage = SuccessMessage
            Message_Showing(sMessage, "success")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = ""
            End If
            sMessage = FailureMessage
            Message_Showing(sMessage, "failure")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub

        '
        ' Page URL, ending in "?" or "&"
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so callers can append "name=value"
                ' directly. In token mode GridAddUrl becomes the current page followed by "?t="
                ' and TableVar, then "&a=gridadd".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If CompanyBranchContactDictionary.UseTokenInUrl Then sUrl &= "t=" & CompanyBranchContactDictionary.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            ' The header text is passed by reference to Page_DataRendering, so that hook can set
            ' or replace it. Nothing is written when the result is empty.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' In token mode, a request belongs to this page only when "t" names this table. The
            ' query string is checked after the posted form value, so a non-empty query "t"
            ' decides the result. Outside token mode every request is accepted.
            If CompanyBranchContactDictionary.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                ' ObjForm is created in Page_Init. When it is Nothing, only the query string can
                ' make the request count.
                If Not (ObjForm Is Nothing) Then bPageRequest = (CompanyBranchContactDictionary.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bPageRequest = (CompanyBranchContactDictionary.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        '
        ' Table object (CompanyBranchContactDictionary)
        '
        Public Property CompanyBranchContactDictionary() As cCompanyBranchContactDictionary
            Get
                ' The table objects live on the parent page, so the shell and this object share
                ' one instance. The constructor creates one only when the parent has none.
                Return ParentPage.CompanyBranchContactDictionary
            End Get
            Set(value As cCompanyBranchContactDictionary)
                ParentPage.CompanyBranchContactDictionary = value
            End Set
        End Property

        '
        ' Table object (CompanyBranch), the master table
        '
        Public Property CompanyBranch() As cCompanyBranch
            Get
                Return ParentPage.CompanyBranch
            End Get
            Set(value As cCompanyBranch)
                ParentPage.CompanyBranch = value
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
            ' The constructor fills the base class fields that identify this page as the "list"
            ' page, before any table object is created with Me as its page.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "CompanyBranchContactDictionary_list"
            m_PageObjTypeName = "cCompanyBranchContactDictionary_list"

            ' Language object
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)

            ' Table objects
            If CompanyBranchContactDictionary Is Nothing Then CompanyBranchContactDictionary = New cCompanyBranchContactDictionary(Me)
            ' Each table object is created only when the parent page does not hold one yet, so an
            ' instance made earlier in the same request is reused. CompanyBranch serves the master
            ' record lookup in Page_Main.
            If CompanyBranch Is Nothing Then CompanyBranch = New cCompanyBranch(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "CompanyBranchContactDictionary"
            ' The detail table becomes both m_Table and CurrentTable. TableName is the key that
            ' Page_Init passes to LoadCurrentUserLevel, so it decides CanList, CanAdd and CanEdit.
            m_Table = CompanyBranchContactDictionary
            CurrentTable = CompanyBranchContactDictionary

            ' Export and page URLs
            ExportPrintUrl = PageUrl & "export=print"
            AddUrl = "CompanyBranchContactDictionaryadd.aspx"
            ' The grid URLs carry their action in "a". Page_Main reads "a" whenever no a_list
            ' value is posted.
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"

            ' Open connection to the database
            If Me.Conn Is Nothing Then Me.Conn = New cConnection

            ' List and export options
            ListOptions = New cListOptions()
            ' Export options render as span elements separated by two non-breaking spaces.
            ' SetupExportOptions adds the only one, "print".
            ExportOptions = New cListOptions()
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' There are three gates, each leading to login.aspx through Page_Terminate: a failed
            ' auto-login, no login after the user level loads, and no list permission.
            ' Response.Redirect with one argument ends the response, so the steps after a redirect
            ' do not run.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The Loading and Loaded hooks wrap LoadCurrentUserLevel. The CanList, CanAdd and
            ' CanEdit values checked later in Page_Init and Page_Main come from this call.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, but both hooks run in every case.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' A query "export" wins over a posted "exporttype". ExportReturnUrl is set to the
                ' current URL only when neither is given, which is an ordinary list request.
                CompanyBranchContactDictionary.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                CompanyBranchContactDictionary.Export = ew_Post("exporttype")
            Else
                CompanyBranchContactDictionary.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = CompanyBranchContactDictionary.Export
            gsExportFile = CompanyBranchContactDictionary.TableVar

            ' Grid add row count
            Dim iGridAddRowCount As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Only a value above 0 changes the number of blank rows in grid add. Otherwise the
            ' table object keeps its own count.
            If iGridAddRowCount > 0 Then CompanyBranchContactDictionary.GridAddRowCount = iGridAddRowCount

            ' Create form object
            ObjForm = New cFormObj

            ' Setup list and export options
            SetupListOptions()
            ' The export options are built here, before Page_Main resolves CurrentAction.
            ' Page_Main therefore hides both option sets again once the action is known to be a
            ' grid add or edit.
            SetupExportOptions()
            ' The parent page's Page_Loading hook runs first, then this object's own Page_Load
            ' hook.
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose is simply a termination without a redirect.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(url As String)
            ' Steps run in a fixed order. First the unload hooks, then Page_Redirecting (which may
            ' change the URL by reference), then the connection and the three table objects are
            ' disposed, and last a redirect happens only when the URL is not empty.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection and table objects
            Conn.Dispose()
            ' These objects are held by the parent page, so disposing them here ends them for the
            ' whole request.
            CompanyBranchContactDictionary.Dispose()
            CompanyBranch.Dispose()
            Users.Dispose()

            ' Redirect
            If ew_NotEmpty(url) Then
                ' Clearing drops the buffered output that Page_Load enabled, so only the redirect
                ' reaches the browser.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            ' Defaults are reset on every request. DisplayRecs is replaced below by the session
            ' value whenever that value is -1 or above 0.
            DisplayRecs = 20
            RecRange = 10
            RecCnt = 0
            SearchWhere = ""
            DbMasterFilter = ""
            DbDetailFilter = ""
            ' When the request fails IsPageRequest, the page size, commands, master key, grid
            ' action and sort are not read from this request. The page size, sort order and
            ' filters kept in the session still apply.
            If IsPageRequest() Then ' Validate request
                SetUpDisplayRecs()
                ' ResetCmd runs before SetUpMasterParms. If "cmd=resetall" and "showmaster" arrive
                ' together, the master link is cleared first and then set again from the new key.
                ResetCmd()
                SetUpMasterParms()

                ' Grid post (a_list) or grid action from the query string (a); cancel and
                ' actions without permission leave the grid
                ObjForm.Index = -1
                ' A posted a_list wins over the query string "a". The grid forms post their insert
                ' or update action this way.
                If ObjForm.HasValue("a_list") Then
                    CompanyBranchContactDictionary.CurrentAction = ObjForm.GetValue("a_list")
                Else
                    CompanyBranchContactDictionary.CurrentAction = ew_Get("a")
                End If
                ' Only gridadd and gridedit survive with the needed permission. A gridinsert or
                ' gridupdate that saves becomes "" and shows the list, one that fails falls back
                ' to gridadd or gridedit, and any other value becomes "".
                Select Case CompanyBranchContactDictionary.CurrentAction
                    Case "gridadd"
                        If Not Security.CanAdd Then CompanyBranchContactDictionary.CurrentAction = ""
                    Case "gridedit"
                        If Not Security.CanEdit Then CompanyBranchContactDictionary.CurrentAction = ""
                    Case "gridinsert"
                        ' A failed insert shows the grid again with the posted values
                        If Not Security.CanAdd Then
                            CompanyBranchContactDictionary.CurrentAction = ""
                        ElseIf GridInsert() Then
                            CompanyBranchContactDictionary.CurrentAction = ""
                        Else
                            CompanyBranchContactDictionary.CurrentAction = "gridadd"
                            CompanyBranchContactDictionary.EventCancelled = True
                        End If
                    Case "gridupdate"
                        If Not Security.CanEdit Then
                            CompanyBranchContactDictionary.CurrentAction = ""
                        ElseIf GridUpdate() Then
                            CompanyBranchContactDictionary.CurrentAction = ""
                        Else
                            CompanyBranchContactDictionary.CurrentAction = "gridedit"
                            CompanyBranchContactDictionary.EventCancelled = True
                        End If
                    Case Else
                        CompanyBranchContactDictionary.CurrentAction = ""
                End Select

                ' Hide all options
                If ew_NotEmpty(CompanyBranchContactDictionary.Export) OrElse CompanyBranchContactDictionary.CurrentAction = "gridadd" OrElse CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                    ' Exporting, or showing an editable grid, hides both the row options and the
                    ' export links.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If CompanyBranchContactDictionary.RecordsPerPage = -1 OrElse CompanyBranchContactDictionary.RecordsPerPage > 0 Then
                DisplayRecs = CompanyBranchContactDictionary.RecordsPerPage
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Master record, shown above the list by the CompanyBranchmaster control
            MasterRecordExists = False
            ' The master record is looked up only when a master link exists. Only the first
            ' matching CompanyBranch row is copied into the fields that the master control
            ' displays.
            If DbMasterFilter <> "" Then
                CompanyBranch.CurrentFilter = DbMasterFilter
                Dim rows As ArrayList = Conn.GetRows(CompanyBranch.SQL)
                MasterRecordExists = (rows.Count > 0)
                If MasterRecordExists Then
                    For Each fld As cField In CompanyBranch.Fields.Values
                        fld.DbValue = rows(0)(fld.FldName)
                        fld.ViewValue = fld.CurrentValue
                    Next
                End If
            End If

            ' Build filter
            Dim sFilter As String = ""
            ' The condition "(0=1)" is false for every row, so a user without list permission gets
            ' an empty list. The detail and search filters are added to whatever filter is already
            ' there.
            If Not Security.CanList Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Set up filter
            CompanyBranchContactDictionary.SessionWhere = sFilter
            ' CurrentFilter is cleared so that the key filter EditRow may have set during a grid
            ' update earlier in this method does not limit the list. The list uses SessionWhere
            ' instead.
            CompanyBranchContactDictionary.CurrentFilter = ""
        End Sub

        '
        ' Set up master table and key from the query string (showmaster=CompanyBranch&BranchID=n),
        ' then the master and detail filters from the ones kept in session
        '
        Public Sub SetUpMasterParms()
            Dim iBranchID As Integer
            ' Both conditions must hold. For example, "showmaster=CompanyBranch&BranchID=abc"
            ' fails TryParse and keeps the master link already in the session, while "BranchID=7"
            ' links the list to branch 7 and restarts at row 1.
            If ew_Get("showmaster") = "CompanyBranch" AndAlso Integer.TryParse(ew_Get("BranchID"), iBranchID) Then
                CompanyBranchContactDictionary.CurrentMasterTable = "CompanyBranch"
                CompanyBranchContactDictionary.MasterBranchID = iBranchID

                ' Reset start position
                StartRec = 1
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            End If
            ' Both filters come from the same master filter. FldIsDetailKey is true only when a
            ' master link exists, and AddRow relies on it to write BranchID from MasterBranchID.
            DbMasterFilter = CompanyBranchContactDictionary.MasterFilter
            DbDetailFilter = CompanyBranchContactDictionary.MasterFilter
            CompanyBranchContactDictionary.BranchID.FldIsDetailKey = (DbDetailFilter <> "")
        End Sub

        '
        ' Set Up Display Records
        '
        Public Sub SetUpDisplayRecs()
            ' A numeric RecPerPage gives that count, "all" in any case gives -1, and any other
            ' text gives 20. For example, "RecPerPage=50" saves 50 to the session and moves back
            ' to row 1.
            Dim sRecPerPage As String = ew_Get("RecPerPage")
            If sRecPerPage <> "" Then
                If IsNumeric(sRecPerPage) Then
                    DisplayRecs = ew_ConvertToInt(sRecPerPage)
                ElseIf ew_SameText(sRecPerPage, "all") Then ' Display all records
                    DisplayRecs = -1
                Else
                    DisplayRecs = 20 ' Non-numeric, load default
                End If
                CompanyBranchContactDictionary.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up Sort parameters
        '
        Public Sub SetUpSortOrder()
            ' Sorting changes only when "order" is present. Every list column gets UpdateSort with
            ' the new order and type, and paging restarts at row 1.
            If ew_Get("order") <> "" Then
                CompanyBranchContactDictionary.CurrentOrder = ew_Get("order")
                CompanyBranchContactDictionary.CurrentOrderType = ew_Get("ordertype")
                For Each fld As cField In ListFields()
                    CompanyBranchContactDictionary.UpdateSort(fld)
                Next
                CompanyBranchContactDictionary.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Fields of the list columns
        Private Function ListFields() As cField()
            With CompanyBranchContactDictionary
                ' These nine columns are the sortable ones, used by SetUpSortOrder and ResetCmd.
                ' DictionaryID and BranchID are not among them.
                Return New cField() {.LanguageID, .Title, .Details, .Sort, .Show, .UserID_Add, .Date_Add, .UserID_Edit, .Date_Edit}
            End With
        End Function

        '
        ' Load Sort Order parameters
        '
        Public Sub LoadSortOrder()
            ' When the session has no ORDER BY but the table defines a default one, that default
            ' is stored in the session. The column named Sort is then marked ascending; its own
            ' Sort property holds its direction.
            Dim sOrderBy As String = CompanyBranchContactDictionary.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" AndAlso CompanyBranchContactDictionary.SqlOrderBy <> "" Then
                CompanyBranchContactDictionary.SessionOrderBy = CompanyBranchContactDictionary.SqlOrderBy
                CompanyBranchContactDictionary.Sort.Sort = "ASC"
            End If
        End Sub

        '
        ' Reset command
        ' - cmd=resetall (Reset master/detail parameters)
        ' - cmd=resetsort (Reset sort parameters)
        '
        Public Sub ResetCmd()
            ' Any non-empty cmd, even an unknown one, resets paging to row 1. Only "resetall"
            ' clears the master link, and only "resetsort" clears the session order and each list
            ' column's sort.
            If ew_Get("cmd") <> "" Then
                Dim sCmd As String = ew_Get("cmd")

                ' Reset master/detail keys
                If ew_SameText(sCmd, "resetall") Then CompanyBranchContactDictionary.CurrentMasterTable = ""

                ' Reset sorting order
                If ew_SameText(sCmd, "resetsort") Then
                    CompanyBranchContactDictionary.SessionOrderBy = ""
                    For Each fld As cField In ListFields()
                        fld.Sort = ""
                    Next
                End If

                ' Reset start position
                StartRec = 1
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up list options
        '
        Public Sub SetupListOptions()
            ' This only raises the ListOptions_Load hook. No options are added to ListOptions in
            ' this class.
            ListOptions_Load()
        End Sub

        '
        ' Render list options
        '
        Public Sub RenderListOptions()
            ' The default options are loaded first, so the ListOptions_Rendered hook can change
            ' them.
            ListOptions.LoadDefault()
            ListOptions_Rendered()
        End Sub

        '
        ' Set up starting record based on the number of records per page and the page number
        '
        Public Sub SetUpStartRec()
            ' TotalRecs is used below, so LoadRecordset must run first. A page size of 0 leaves
            ' StartRec and the session untouched.
            If DisplayRecs = 0 Then Return
            If IsPageRequest() Then ' Validate request
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    CompanyBranchContactDictionary.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim PageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' For example, with 20 per page and 45 rows, pageno=3 gives 41, which equals
                    ' the last page's first row, 44\20*20+1 = 41. pageno=5 gives 81, clamped to
                    ' 41, and pageno=0 gives -19, raised to 1.
                    StartRec = (PageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    CompanyBranchContactDictionary.StartRecordNumber = StartRec
                End If
            End If
            ' StartRec is always re-read from the session, so "start" and "pageno" count only
            ' through the value stored above. Without either of them, the last saved position is
            ' used.
            StartRec = CompanyBranchContactDictionary.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                CompanyBranchContactDictionary.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load recordset
        '
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            ' The Recordset_Selecting hook runs before ListSQL is read, so it sees the current
            ' filter before the query text is built.
            CompanyBranchContactDictionary.Recordset_Selecting(CompanyBranchContactDictionary.CurrentFilter)
            Dim sSql As String = CompanyBranchContactDictionary.ListSQL

            ' Get record count first
            TotalRecs = -1
            Try
                TotalRecs = CInt(Conn.ExecuteScalar(CompanyBranchContactDictionary.SelectCountSQL))
            Catch
                TotalRecs = -1
            End Try
            Dim drRs As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            If TotalRecs < 0 AndAlso drRs IsNot Nothing AndAlso drRs.HasRows Then
                TotalRecs = 0
                Do While drRs.Read
                    TotalRecs += 1
                Loop
                drRs.Close()
                drRs = Conn.GetDataReader(sSql)
            End If
            CompanyBranchContactDictionary.Recordset_Selected(drRs)
            Return drRs
        End Function

        '
        ' Load row values from datareader
        '
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' With no reader, the fields keep the values of the previous row.
            If dr Is Nothing Then Return
            ' Row_Selected sees the row dictionary before its values are copied into the fields.
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            CompanyBranchContactDictionary.Row_Selected(row)
            CompanyBranchContactDictionary.DictionaryID.DbValue = row("DictionaryID")
            CompanyBranchContactDictionary.BranchID.DbValue = row("BranchID")
            CompanyBranchContactDictionary.LanguageID.DbValue = row("LanguageID")
            CompanyBranchContactDictionary.Title.DbValue = row("Title")
            CompanyBranchContactDictionary.Details.DbValue = row("Details")
            CompanyBranchContactDictionary.Sort.DbValue = row("Sort")
            ' Show is stored as the string "1" or "0". RowToWrite turns it back into a Boolean by
            ' comparing it with "1".
            CompanyBranchContactDictionary.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            CompanyBranchContactDictionary.UserID_Add.DbValue = row("UserID_Add")
            CompanyBranchContactDictionary.Date_Add.DbValue = row("Date_Add")
            CompanyBranchContactDictionary.UserID_Edit.DbValue = row("UserID_Edit")
            CompanyBranchContactDictionary.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        '
        ' Load default values of a new grid row
        '
        Public Sub LoadDefaultValues()
            ' Every field starts with DBNull as both its current and old value, so a new grid row
            ' is blank and counts as unchanged.
            For Each fld As cField In CompanyBranchContactDictionary.Fields.Values
                fld.CurrentValue = DBNull.Value
                fld.OldValue = fld.CurrentValue
            Next
        End Sub

        '
        ' Load the values of the current grid row (ObjForm.Index) from the form
        '
        Public Sub LoadFormValues()
            ' Only the six editable inputs, with the "x_" prefix, are read for the row that
            ' ObjForm.Index points to. BranchID and the audit fields are never taken from the
            ' form. AddRow and EditRow set them.
            CompanyBranchContactDictionary.DictionaryID.FormValue = ObjForm.GetValue("x_DictionaryID")
            CompanyBranchContactDictionary.LanguageID.FormValue = ObjForm.GetValue("x_LanguageID")
            CompanyBranchContactDictionary.Title.FormValue = ObjForm.GetValue("x_Title")
            CompanyBranchContactDictionary.Details.FormValue = ObjForm.GetValue("x_Details")
            CompanyBranchContactDictionary.Sort.FormValue = ObjForm.GetValue("x_Sort")
            CompanyBranchContactDictionary.Show.FormValue = ObjForm.GetValue("x_Show")
        End Sub

        '
        ' Restore the posted values of a grid row after a failed grid insert or update
        '
        Public Sub RestoreCurrentRowFormValues(ByVal idx As Object)
            ' The index must be set before the form values are read, because GetValue returns the
            ' inputs of that row.
            ObjForm.Index = ew_ConvertToInt(idx)
            LoadFormValues()
        End Sub

        '
        ' A posted grid row is empty when no input differs from its old value
        '
        Public Function EmptyRow() As Boolean
            ' An input absent from the post does not count as a change. For example, with Title ""
            ' against an old "" and the other inputs missing, the row is empty.
            For Each sFld As String In New String() {"LanguageID", "Title", "Details", "Sort", "Show"}
                If ObjForm.HasValue("x_" & sFld) AndAlso Not ew_SameStr(ObjForm.GetValue("x_" & sFld), ObjForm.GetValue("o_" & sFld)) Then Return False
            Next
            Return True
        End Function

        '
        ' Validate the posted grid rows and return the indexes of those to save, or Nothing when one is
        ' not valid. A blank row is skipped in a grid add, and in a grid edit when it was added there
        ' (k_action insert).
        '
        Private Function ValidRowIndexes(ByVal bGridAdd As Boolean) As List(Of Integer)
            ' key_count is a page-level input, so it is read at index -1. A key_count of 0 yields
            ' an empty list, which GridInsert reports as "NoAddRecord".
            ObjForm.Index = -1
            Dim iKeyCount As Integer = ew_ConvertToInt(ObjForm.GetValue("key_count"))
            Dim rowIndexes As New List(Of Integer)
            For i As Integer = 1 To iKeyCount
                ObjForm.Index = i
                ' A row marked k_blankrow is always skipped. In grid add every empty row is
                ' skipped, while in grid edit only empty rows added there are. Existing rows are
                ' validated even when unchanged.
                If Not ObjForm.HasValue("k_blankrow") AndAlso Not ((bGridAdd OrElse ObjForm.GetValue("k_action") = "insert") AndAlso EmptyRow()) Then
                    LoadFormValues()
                    ' The first invalid row stops the loop with its errors in FailureMessage.
                    ' Validation finishes before any write, so an invalid row means nothing is
                    ' saved.
                    If Not ValidateForm() Then
                        FailureMessage = gsFormError
                        Return Nothing
                    End If
                    rowIndexes.Add(i)
                End If
            Next
            Return rowIndexes
        End Function

        '
        ' Grid insert: validate every filled row, then insert them for the master branch
        '
        Public Function GridInsert() As Boolean
            ' Nothing counts as an error, and so does having no filled row, so both keep the grid
            ' open for another try.
            Dim rowIndexes As List(Of Integer) = ValidRowIndexes(True)
            If rowIndexes Is Nothing Then Return False
            If rowIndexes.Count = 0 Then
                FailureMessage = Language.Phrase("NoAddRecord")
                Return False
            End If
            ' The Grid_Inserting hook can cancel the whole batch before any row is written.
            If Not CompanyBranchContactDictionary.Grid_Inserting() Then
                FailureMessage = Language.Phrase("InsertCancelled")
                Return False
            End If
            For Each i As Integer In rowIndexes
                ObjForm.Index = i
                ' Validation left the fields holding the last validated row, so each row's form
                ' values are loaded again right before it is written.
                LoadFormValues()
                ' AddRow sets its own failure message, so the loop only stops.
                If Not AddRow() Then Return False
            Next
            CompanyBranchContactDictionary.Grid_Inserted()
            SuccessMessage = Language.Phrase("InsertSuccess")
            Return True
        End Function

        '
        ' Grid update: validate every posted row, then save them; a row added in the grid (k_action
        ' insert) is inserted for the master branch
        '
        Public Function GridUpdate() As Boolean
            ' Unlike GridInsert, there is no zero-row check, so a grid update with nothing to save
            ' still reports "UpdateSuccess".
            Dim rowIndexes As List(Of Integer) = ValidRowIndexes(False)
            If rowIndexes Is Nothing Then Return False
            If Not CompanyBranchContactDictionary.Grid_Updating() Then
                FailureMessage = Language.Phrase("UpdateCancelled")
                Return False
            End If
            For Each i As Integer In rowIndexes
                ObjForm.Index = i
                LoadFormValues()
                ' A row added during the grid edit, marked k_action "insert", is inserted; every
                ' other row updates its existing record.
                If Not If(ObjForm.GetValue("k_action") = "insert", AddRow(), EditRow()) Then Return False
            Next
            CompanyBranchContactDictionary.Grid_Updated()
            SuccessMessage = Language.Phrase("UpdateSuccess")
            Return True
        End Function

        '
        ' Validate the current grid row
        '
        Public Function ValidateForm() As Boolean
            ' The error text is reset for each row, and messages accumulate. For example, an empty
            ' Title with Sort "x" yields two messages and a result of False.
            gsFormError = ""
            If ew_Empty(CompanyBranchContactDictionary.Title.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & CompanyBranchContactDictionary.Title.FldCaption)
            End If
            If Not ew_CheckInteger(CompanyBranchContactDictionary.Sort.FormValue) Then
                ew_AddMessage(gsFormError, CompanyBranchContactDictionary.Sort.FldErrMsg)
            End If
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sCustomError As String = ""
            ' Because AndAlso short-circuits, Form_CustomValidate is called only when the built-in
            ' checks pass. Its error text is still appended to gsFormError.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sCustomError)
            ew_AddMessage(gsFormError, sCustomError)
        End Function

        ' Values of the current row to write
        Private Function RowToWrite() As OrderedDictionary
            ' Only the five editable columns are written here. Show is passed as a Boolean derived
            ' from the "1" or "0" string, and each call gets its own second value: "" for Title,
            ' False for Show and DBNull for the others.
            Dim rs As New OrderedDictionary()
            CompanyBranchContactDictionary.LanguageID.SetDbValue(rs, CompanyBranchContactDictionary.LanguageID.CurrentValue, DBNull.Value, False)
            CompanyBranchContactDictionary.Title.SetDbValue(rs, CompanyBranchContactDictionary.Title.CurrentValue, "", False)
            CompanyBranchContactDictionary.Details.SetDbValue(rs, CompanyBranchContactDictionary.Details.CurrentValue, DBNull.Value, False)
            CompanyBranchContactDictionary.Sort.SetDbValue(rs, CompanyBranchContactDictionary.Sort.CurrentValue, DBNull.Value, False)
            CompanyBranchContactDictionary.Show.SetDbValue(rs, Convert.ToString(CompanyBranchContactDictionary.Show.CurrentValue) = "1", False, False)
            Return rs
        End Function

        '
        ' Add record
        '
        Public Function AddRow() As Boolean
            Dim rsIns As OrderedDictionary = RowToWrite()
            ' BranchID is written only when the list is linked to a master branch. Otherwise the
            ' insert carries no BranchID.
            If CompanyBranchContactDictionary.BranchID.FldIsDetailKey Then rsIns("BranchID") = CompanyBranchContactDictionary.MasterBranchID
            rsIns("UserID_Add") = CurrentUserID()
            rsIns("Date_Add") = ew_CurrentDateTime()
            ' The Row_Inserting hook may cancel the insert. An exception from Insert is turned
            ' into the failure message instead of being thrown.
            If Not CompanyBranchContactDictionary.Row_Inserting(Nothing, rsIns) Then
                FailureMessage = Language.Phrase("InsertCancelled")
                Return False
            End If
            Try
                CompanyBranchContactDictionary.Insert(rsIns)
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            End Try
            CompanyBranchContactDictionary.Row_Inserted(Nothing, rsIns)
            Return True
        End Function

        '
        ' Update record of the current row's DictionaryID
        '
        Public Function EditRow() As Boolean
            ' KeyFilter selects the record of the current row. Its DictionaryID came from the
            ' "x_DictionaryID" input read by LoadFormValues, and the stored row is read first so
            ' the hooks get the old values.
            CompanyBranchContactDictionary.CurrentFilter = CompanyBranchContactDictionary.KeyFilter
            Dim rows As ArrayList = Conn.GetRows(CompanyBranchContactDictionary.SQL)
            If rows.Count = 0 Then
                FailureMessage = Language.Phrase("NoRecord")
                Return False
            End If
            Dim rsOld As OrderedDictionary = rows(0)
            Dim rsUpd As OrderedDictionary = RowToWrite()
            ' Only the edit stamps are set, so UserID_Add and Date_Add keep their stored values.
            rsUpd("UserID_Edit") = CurrentUserID()
            rsUpd("Date_Edit") = ew_CurrentDateTime()
            If Not CompanyBranchContactDictionary.Row_Updating(rsOld, rsUpd) Then
                FailureMessage = Language.Phrase("UpdateCancelled")
                Return False
            End If
            Try
                CompanyBranchContactDictionary.Update(rsUpd)
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            End Try
            CompanyBranchContactDictionary.Row_Updated(rsOld, rsUpd)
            Return True
        End Function

        ' Languages of the LanguageID lookup, read once per request
        Private Function Languages() As ArrayList
            ' Each lookup row holds LanguageID and the language name under DispFld, ordered by
            ' name.
            If alLanguages Is Nothing Then alLanguages = Conn.GetRows("SELECT [LanguageID], [Name] AS [DispFld] FROM [dbo].[Language] ORDER BY [Name] ASC")
            Return alLanguages
        End Function

        '
        ' RenderRow
        '
        Public Sub RenderRow()
            CompanyBranchContactDictionary.Row_Rendering()

            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' LanguageID: the language name, or the ID when it is not found
                CompanyBranchContactDictionary.LanguageID.ViewValue = CompanyBranchContactDictionary.LanguageID.CurrentValue
                ' The loop does not stop at a match, so the last matching language wins. When none
                ' matches, the raw ID stays as the displayed value.
                For Each odLang As OrderedDictionary In Languages()
                    If ew_SameStr(odLang("LanguageID"), CompanyBranchContactDictionary.LanguageID.CurrentValue) Then CompanyBranchContactDictionary.LanguageID.ViewValue = odLang("DispFld")
                Next
                CompanyBranchContactDictionary.Title.ViewValue = CompanyBranchContactDictionary.Title.CurrentValue
                CompanyBranchContactDictionary.Details.ViewValue = CompanyBranchContactDictionary.Details.CurrentValue
                CompanyBranchContactDictionary.Sort.ViewValue = CompanyBranchContactDictionary.Sort.CurrentValue
                CompanyBranchContactDictionary.Show.ViewValue = CompanyBranchContactDictionary.Show.CurrentValue
                CompanyBranchContactDictionary.UserID_Add.ViewValue = CompanyBranchContactDictionary.UserID_Add.CurrentValue
                CompanyBranchContactDictionary.Date_Add.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Add.CurrentValue, 11)
                CompanyBranchContactDictionary.UserID_Edit.ViewValue = CompanyBranchContactDictionary.UserID_Edit.CurrentValue
                CompanyBranchContactDictionary.Date_Edit.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Edit.CurrentValue, 11)

            ElseIf CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD OrElse CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then ' Grid row

                ' LanguageID: option list with an empty first entry
                Dim alLang As New ArrayList(Languages())
                ' Copying the list leaves the cached alLanguages unchanged for later rows. Only
                ' the copy gains the leading entry with an empty value and the "PleaseSelect"
                ' phrase.
                alLang.Insert(0, New OrderedDictionary())
                CType(alLang(0), OrderedDictionary).Add("0", "")
                CType(alLang(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CompanyBranchContactDictionary.LanguageID.EditValue = alLang
                ' Text values are HTML-encoded before they are placed in the grid's input fields.
                CompanyBranchContactDictionary.Title.EditValue = ew_HtmlEncode(CompanyBranchContactDictionary.Title.CurrentValue)
                CompanyBranchContactDictionary.Details.EditValue = ew_HtmlEncode(CompanyBranchContactDictionary.Details.CurrentValue)
                CompanyBranchContactDictionary.Sort.EditValue = ew_HtmlEncode(CompanyBranchContactDictionary.Sort.CurrentValue)
                CompanyBranchContactDictionary.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If CompanyBranchContactDictionary.RowType <> EW_ROWTYPE_AGGREGATEINIT Then CompanyBranchContactDictionary.Row_Rendered()
        End Sub

        '
        ' Set up export options
        '
        Public Sub SetupExportOptions()
            ' Print is the only export option. It is hidden when exporting or when any action is
            ' current.
            Dim oListOpt As cListOption = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True
            If ew_NotEmpty(CompanyBranchContactDictionary.Export) OrElse ew_NotEmpty(CompanyBranchContactDictionary.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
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
        ' type = ""|"success"|"failure"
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
            ' The custom validation hook accepts every row as written. Any text it sets in
            ' CustomError is still added to gsFormError by ValidateForm.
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
