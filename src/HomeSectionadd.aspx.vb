''' <summary>
''' Handles the add form for one HomeSection record: a new blank record, or a copy of an existing
''' one. Page_Load builds the nested cHomeSection_add object, runs Page_Init for login and
''' add-permission checks, then runs Page_Main. Page_Main chooses an action code: "I" for a blank
''' form, "C" to copy the row named by HomeSectionID in the query string, or the posted a_add value,
''' where "A" inserts through AddRow and redirects. The HomeSection and Users table objects,
''' Language and Conn are kept on the parent page, and this object reaches them through ParentPage.
''' Status messages are kept in session and written once by ShowMessage. Page_Unload disposes the
''' page object, which runs Page_Terminate with an empty URL to close the connection and dispose the
''' tables.
''' </summary>
Public Class HomeSectionadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Page object for this request, set at the start of Page_Load; Page_Unload disposes it only
    ''' when it has been assigned.
    ''' </summary>
    Public HomeSection_add As cHomeSection_add

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor binds the object to this page, creates Language and the table objects
        ' when the page has none, and opens Conn, so it must run before Page_Init or Page_Main.
        HomeSection_add = New cHomeSection_add(Me)
        CurrentPage = HomeSection_add

        ' Page Init
        HomeSection_add.Page_Init()
        ' Output is buffered so that Page_Terminate can still clear the response and redirect
        ' after the page has begun writing.
        Response.Buffer = True
        ew_Header(False)

        ' Page Main
        HomeSection_add.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, so at unload the connection is closed
        ' and the tables disposed without any redirect.
        If Not HomeSection_add Is Nothing Then HomeSection_add.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cHomeSection_add
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Text passed through the Page_DataRendering hook by ShowPageHeader and written only if
        ''' the result is not empty; PageFooter works the same way through Page_DataRendered.
        ''' </summary>
        Public PageHeader As String = ""

        Public PageFooter As String = ""

        ''' <summary>
        ''' Reader opened by LoadOldRecord on the row whose key is stored for the table. It is left
        ''' open for Page_Main, which turns it into a dictionary for AddRow. It is Nothing when no
        ''' key is stored.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader = Nothing

        ''' <summary>
        ''' For a post, holds LoadOldRecord's result, which is True whenever a key is stored, even
        ''' if no row was read. For a first visit, True only when the query string names a
        ''' HomeSectionID.
        ''' </summary>
        Public CopyRecord As Boolean

        ' Session message
        Public Property Message() As String
            Get
                ' Reads the general message from session. Setting it does not simply store v: the
                ' stored text and v go to ew_AddMessage, and msg is written back afterwards.
                ' ValidateForm uses ew_AddMessage the same way to gather several errors into
                ' gsFormError.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Session message for failure
        Public Property FailureMessage() As String
            Get
                ' Failure text is kept under its own session key; the setter combines it with any
                ' earlier text, like Message does.
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Session message for success
        Public Property SuccessMessage() As String
            Get
                ' Success text is kept under a third session key and combined with earlier text in
                ' the same way.
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim msg = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            ' Handles the general, success and failure messages in that order. Message_Showing
            ' gets each one by reference and may change or blank it. A non-empty message is
            ' written in a paragraph with its own CSS class.
            Dim sMessage As String, sSuccessMessage As String, sErrorMessage As String
            sMessage = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' The session entry is cleared only after the text is written, so a message
                ' appears once. An empty message leaves its entry alone.
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            sSuccessMessage = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' Ends in "?" or "&" so callers can append parameters. For example, with the token
                ' on and a TableVar of HomeSection, the result is the current page name followed
                ' by "?t=HomeSection&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If HomeSection.UseTokenInUrl Then sUrl = sUrl & "t=" & HomeSection.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            ' The hook gets a copy of PageHeader by reference, so it can change what is written
            ' without changing the field.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' With URL tokens off, every request counts as meant for this page. With tokens on,
            ' the t value must equal TableVar.
            If HomeSection.UseTokenInUrl Then
                Dim bPageRequest = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (HomeSection.TableVar = ObjForm.GetValue("t"))
                End If
                ' The query string is checked after the form and wins. For example, form
                ' t=HomeSection with query t=Other gives False; with no query t, only the form
                ' value counts.
                If ew_Get("t") <> "" Then
                    bPageRequest = (HomeSection.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' Property to access the parent Page
        Public ReadOnly Property AspNetPage As HomeSectionadd
            Get
                ' m_ParentPage is the page passed to the constructor, returned here as this page's
                ' class.
                Return m_ParentPage
            End Get
        End Property

        ' Table HomeSection
        Public Property HomeSection As cHomeSection
            Get
                ' The table object is kept on the parent page, so this object and the page share
                ' one instance; the constructor creates it only when the parent has none.
                Return ParentPage.HomeSection
            End Get
            Set(v As cHomeSection)
                ParentPage.HomeSection = v
            End Set
        End Property

        ' Table Users
        Public Property Users As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ''' <summary>
        ''' Sets the identifiers used for this page, then creates the shared Language, HomeSection
        ''' and Users objects only when missing. HomeSection must exist before it is made the
        ''' current table.
        ''' </summary>
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "HomeSection_add"
            m_PageObjTypeName = "cHomeSection_add"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If HomeSection Is Nothing Then HomeSection = New cHomeSection(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "HomeSection"
            ' m_Table and CurrentTable both point at the shared HomeSection object, which the rest
            ' of the class works on.
            m_Table = HomeSection
            CurrentTable = HomeSection

            ' Open connection to database
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()
            ' The security object is rebuilt on each request, so login and permission state comes
            ' from the checks below, not from an earlier request.
            Security = New cAdvancedSecurity(Me)

            ' Check security for current user
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' Auto-login is tried first. If the user is still not logged in, the URL is saved and
            ' the page ends with a redirect to the login page.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for TableName are loaded between the two permission hooks, so the hooks
            ' see the state before and after loading.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' Login is checked again because loading the user level comes between this check and
            ' the first one.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without add permission is sent to the list page, and the URL is
            ' saved first.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("HomeSectionlist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user. Both hooks run either way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' The form object must exist before Page_Main reads posted values. The global
            ' Page_Loading hook runs before the page's own Page_Load hook.
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Used at unload; the empty URL means cleanup only.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global page unloaded event (in userfn.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up table objects
            HomeSection.Dispose()
            ' Cleanup happens before any redirect, after the unload and redirecting hooks.
            ' Page_Redirecting gets the URL by reference, so the value tested below is whatever
            ' the hook left.
            Users.Dispose()

            ' Go to url if specified
            If ew_NotEmpty(url) Then
                ' Clearing the buffered output drops anything already written, so only the
                ' redirect goes back to the browser.
                HttpContext.Current.Response.Clear()
                ' Response.Redirect with a single argument ends the response, so code after a
                ' Page_Terminate call with a URL does not run in the normal case.
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        '  Page Main
        '
        Public Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then ' Check if add / copy
                ' A non-empty a_add value marks a post of this form, and the posted value, for
                ' example "A", becomes the action.
                HomeSection.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                ' The row named by the stored key is loaded before the form values. This order
                ' lets posted values take over from the copied row, while the photo keeps the
                ' copied file name.
                CopyRecord = LoadOldRecord() ' Load old recordset
                ' The upload is read before the text fields so the photo action and file are known
                ' when AddRow runs.
                GetUploadFiles() ' Get upload files
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    ' Resetting to "I" makes the Select Case below do nothing, so the form is
                    ' drawn again with the posted values and the errors.
                    HomeSection.CurrentAction = "I" ' Form error, reset action
                    HomeSection.EventCancelled = True ' Event cancelled
                    RestoreFormValues() ' Restore form values
                    ' gsFormError holds the errors gathered by ValidateForm, including any from
                    ' Form_CustomValidate.
                    FailureMessage = gsFormError ' Set validation message
                End If
            Else ' Not post back form

                ' Load key from QueryString
                CopyRecord = True
                ' For example, ?HomeSectionID=7 stores key 7 and sets action "C", so LoadRow reads
                ' row 7 into the blank form. LoadOldRecord reads the same key back through GetKey
                ' when the form is posted.
                If ew_Get("HomeSectionID") <> "" Then
                    HomeSection.HomeSectionID.QueryStringValue = ew_Get("HomeSectionID")
                    HomeSection.SetKey("HomeSectionID", HomeSection.HomeSectionID.CurrentValue) ' Set up key
                Else
                    ' With no id in the query string, the stored key is cleared. A later post then
                    ' has no old record and OldRecordset stays Nothing.
                    HomeSection.SetKey("HomeSectionID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then ' Copy record
                    HomeSection.CurrentAction = "C" ' Set up action
                Else
                    HomeSection.CurrentAction = "I" ' Display blank record
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' "I" adds nothing beyond what has been loaded. Any other action code also falls
            ' through to rendering.
            Select Case HomeSection.CurrentAction
                Case "I" ' Blank record, no action
                Case "C" ' Copy an existing record
                    ' If the row to copy is missing or the read fails, the user returns to the
                    ' list page with a no-record message.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                        Page_Terminate("HomeSectionlist.aspx") ' Clean up and return
                    End If
                Case "A" ' Add new record
                    ' SendEmail is set only for an insert attempt. The table object decides what
                    ' to do with it.
                    HomeSection.SendEmail = True ' Send email on add success
                    ' The old row, converted to a dictionary, goes to AddRow so the insert hooks
                    ' can see the record that was copied.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Dim sReturnUrl As String = HomeSection.ReturnUrl
                        ' If the return page is the view page, the user is sent to ViewUrl
                        ' instead. By then that URL holds the new HomeSectionID set by AddRow.
                        If ew_GetPageName(sReturnUrl) = "HomeSectionview.aspx" Then sReturnUrl = HomeSection.ViewUrl ' View paging, return to View page with keyurl directly
                        Page_Terminate(sReturnUrl) ' Clean up and return
                    Else
                        ' On a failed insert, the posted values are put back so the user can
                        ' correct them. The failure text was already set inside AddRow.
                        HomeSection.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            HomeSection.RowType = EW_ROWTYPE_ADD ' Render add type

            ' Render row
            HomeSection.ResetAttrs()
            ' RowType is set to add for every path, including copy and failed posts, so the same
            ' edit form is always drawn.
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Public Sub GetUploadFiles()
            ' The upload reads the file posted at the same form index as the rest of the record.
            HomeSection.Photo.Upload.Index = ObjForm.Index
            HomeSection.Photo.Upload.UploadFile()
        End Sub

        '
        ' Load default values
        '
        Public Sub LoadDefaultValues()
            ' Every edit field except HomeSectionID is set to DBNull, and OldValue is set to
            ' match. The photo's Upload.DbValue is cleared too, because RenderRow takes the photo
            ' from there.
            HomeSection.Position.CurrentValue = DBNull.Value
            HomeSection.Position.OldValue = HomeSection.Position.CurrentValue
            HomeSection.Title_AR.CurrentValue = DBNull.Value
            HomeSection.Title_AR.OldValue = HomeSection.Title_AR.CurrentValue
            HomeSection.Title_EN.CurrentValue = DBNull.Value
            HomeSection.Title_EN.OldValue = HomeSection.Title_EN.CurrentValue
            HomeSection.Photo.Upload.DbValue = DBNull.Value
            HomeSection.Photo.CurrentValue = DBNull.Value
            HomeSection.Photo.OldValue = HomeSection.Photo.CurrentValue
            HomeSection.Caption_AR.CurrentValue = DBNull.Value
            HomeSection.Caption_AR.OldValue = HomeSection.Caption_AR.CurrentValue
            HomeSection.Caption_EN.CurrentValue = DBNull.Value
            HomeSection.Caption_EN.OldValue = HomeSection.Caption_EN.CurrentValue
            HomeSection.Description_AR.CurrentValue = DBNull.Value
            HomeSection.Description_AR.OldValue = HomeSection.Description_AR.CurrentValue
            HomeSection.Description_EN.CurrentValue = DBNull.Value
            HomeSection.Description_EN.OldValue = HomeSection.Description_EN.CurrentValue
            HomeSection.LinkAR.CurrentValue = DBNull.Value
            HomeSection.LinkAR.OldValue = HomeSection.LinkAR.CurrentValue
            HomeSection.LinkEN.CurrentValue = DBNull.Value
            HomeSection.LinkEN.OldValue = HomeSection.LinkEN.CurrentValue
            HomeSection.BootStrapIcon.CurrentValue = DBNull.Value
            HomeSection.BootStrapIcon.OldValue = HomeSection.BootStrapIcon.CurrentValue
            HomeSection.Sort_AR.CurrentValue = DBNull.Value
            HomeSection.Sort_AR.OldValue = HomeSection.Sort_AR.CurrentValue
            HomeSection.Sort_EN.CurrentValue = DBNull.Value
            HomeSection.Sort_EN.OldValue = HomeSection.Sort_EN.CurrentValue
            HomeSection.Show_AR.CurrentValue = DBNull.Value
            HomeSection.Show_AR.OldValue = HomeSection.Show_AR.CurrentValue
            HomeSection.Show_EN.CurrentValue = DBNull.Value
            HomeSection.Show_EN.OldValue = HomeSection.Show_EN.CurrentValue
            HomeSection.Special_AR.CurrentValue = DBNull.Value
            HomeSection.Special_AR.OldValue = HomeSection.Special_AR.CurrentValue
            HomeSection.Special_EN.CurrentValue = DBNull.Value
            HomeSection.Special_EN.OldValue = HomeSection.Special_EN.CurrentValue
        End Sub

        '
        ' Load form values
        '
        Public Sub LoadFormValues()
            ' Each posted field is named "x_" plus the field name. A field marked as a detail key
            ' keeps its current value. Photo is not read here because it comes through
            ' GetUploadFiles, and HomeSectionID is not read either.
            If Not HomeSection.Position.FldIsDetailKey Then
                HomeSection.Position.FormValue = ObjForm.GetValue("x_Position")
            End If
            If Not HomeSection.Title_AR.FldIsDetailKey Then
                HomeSection.Title_AR.FormValue = ObjForm.GetValue("x_Title_AR")
            End If
            If Not HomeSection.Title_EN.FldIsDetailKey Then
                HomeSection.Title_EN.FormValue = ObjForm.GetValue("x_Title_EN")
            End If
            If Not HomeSection.Caption_AR.FldIsDetailKey Then
                HomeSection.Caption_AR.FormValue = ObjForm.GetValue("x_Caption_AR")
            End If
            If Not HomeSection.Caption_EN.FldIsDetailKey Then
                HomeSection.Caption_EN.FormValue = ObjForm.GetValue("x_Caption_EN")
            End If
            If Not HomeSection.Description_AR.FldIsDetailKey Then
                HomeSection.Description_AR.FormValue = ObjForm.GetValue("x_Description_AR")
            End If
            If Not HomeSection.Description_EN.FldIsDetailKey Then
                HomeSection.Description_EN.FormValue = ObjForm.GetValue("x_Description_EN")
            End If
            If Not HomeSection.LinkAR.FldIsDetailKey Then
                HomeSection.LinkAR.FormValue = ObjForm.GetValue("x_LinkAR")
            End If
            If Not HomeSection.LinkEN.FldIsDetailKey Then
                HomeSection.LinkEN.FormValue = ObjForm.GetValue("x_LinkEN")
            End If
            If Not HomeSection.BootStrapIcon.FldIsDetailKey Then
                HomeSection.BootStrapIcon.FormValue = ObjForm.GetValue("x_BootStrapIcon")
            End If
            If Not HomeSection.Sort_AR.FldIsDetailKey Then
                HomeSection.Sort_AR.FormValue = ObjForm.GetValue("x_Sort_AR")
            End If
            If Not HomeSection.Sort_EN.FldIsDetailKey Then
                HomeSection.Sort_EN.FormValue = ObjForm.GetValue("x_Sort_EN")
            End If
            If Not HomeSection.Show_AR.FldIsDetailKey Then
                HomeSection.Show_AR.FormValue = ObjForm.GetValue("x_Show_AR")
            End If
            If Not HomeSection.Show_EN.FldIsDetailKey Then
                HomeSection.Show_EN.FormValue = ObjForm.GetValue("x_Show_EN")
            End If
            If Not HomeSection.Special_AR.FldIsDetailKey Then
                HomeSection.Special_AR.FormValue = ObjForm.GetValue("x_Special_AR")
            End If
            If Not HomeSection.Special_EN.FldIsDetailKey Then
                HomeSection.Special_EN.FormValue = ObjForm.GetValue("x_Special_EN")
            End If
        End Sub

        '
        ' Restore form values
        '
        Public Sub RestoreFormValues()
            ' The old record is loaded again first. Then each posted FormValue is copied into
            ' CurrentValue, so posted text replaces what the copied row held.
            LoadOldRecord()
            HomeSection.Position.CurrentValue = HomeSection.Position.FormValue
            HomeSection.Title_AR.CurrentValue = HomeSection.Title_AR.FormValue
            HomeSection.Title_EN.CurrentValue = HomeSection.Title_EN.FormValue
            HomeSection.Caption_AR.CurrentValue = HomeSection.Caption_AR.FormValue
            HomeSection.Caption_EN.CurrentValue = HomeSection.Caption_EN.FormValue
            HomeSection.Description_AR.CurrentValue = HomeSection.Description_AR.FormValue
            HomeSection.Description_EN.CurrentValue = HomeSection.Description_EN.FormValue
            HomeSection.LinkAR.CurrentValue = HomeSection.LinkAR.FormValue
            HomeSection.LinkEN.CurrentValue = HomeSection.LinkEN.FormValue
            HomeSection.BootStrapIcon.CurrentValue = HomeSection.BootStrapIcon.FormValue
            HomeSection.Sort_AR.CurrentValue = HomeSection.Sort_AR.FormValue
            HomeSection.Sort_EN.CurrentValue = HomeSection.Sort_EN.FormValue
            HomeSection.Show_AR.CurrentValue = HomeSection.Show_AR.FormValue
            HomeSection.Show_EN.CurrentValue = HomeSection.Show_EN.FormValue
            HomeSection.Special_AR.CurrentValue = HomeSection.Special_AR.FormValue
            HomeSection.Special_EN.CurrentValue = HomeSection.Special_EN.FormValue
            HomeSection.HomeSectionID.CurrentValue = HomeSection.HomeSectionID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' The filter comes from the key set in Page_Main and is passed to Row_Selecting before
            ' it becomes CurrentFilter. Only the first row read is used.
            Dim rs As System.Data.SqlClient.SqlDataReader = Nothing
            Dim sFilter As String = HomeSection.KeyFilter
            ' Call Row Selecting event
            HomeSection.Row_Selecting(sFilter)
            ' Load SQL based on filter
            HomeSection.CurrentFilter = sFilter
            Dim sSql As String = HomeSection.SQL
            Try
                rs = Conn.GetTempDataReader(sSql)
                ' No row, or any exception while reading, gives False. Page_Main turns that into a
                ' redirect to the list page.
                If Not rs.Read Then
                    Return False
                Else
                    LoadRowValues(rs) ' Load row values
                    Return True
                End If
            Catch ex As Exception
                Return False
            Finally
                ' The temporary reader is closed in Finally, so it is closed even when a Return
                ' inside Try is taken.
                Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' The caller must already have moved the reader onto a row with Read. A Nothing reader
            ' leaves all fields unchanged.
            If dr Is Nothing Then Exit Sub
            ' Call Row Selected event
            Dim rsRow As OrderedDictionary = Conn.GetRow(dr)
            ' The row is copied into a dictionary and passed to Row_Selected before the values are
            ' taken from that dictionary.
            HomeSection.Row_Selected(rsRow)
            HomeSection.HomeSectionID.DbValue = rsRow("HomeSectionID")
            HomeSection.Position.DbValue = rsRow("Position")
            HomeSection.Title_AR.DbValue = rsRow("Title_AR")
            HomeSection.Title_EN.DbValue = rsRow("Title_EN")
            ' The file name is stored both in Upload.DbValue and in the field's DbValue. RenderRow
            ' and AddRow read the Upload copy.
            HomeSection.Photo.Upload.DbValue = rsRow("Photo")
            HomeSection.Photo.DbValue = rsRow("Photo")
            HomeSection.Caption_AR.DbValue = rsRow("Caption_AR")
            HomeSection.Caption_EN.DbValue = rsRow("Caption_EN")
            HomeSection.Description_AR.DbValue = rsRow("Description_AR")
            HomeSection.Description_EN.DbValue = rsRow("Description_EN")
            HomeSection.LinkAR.DbValue = rsRow("LinkAR")
            HomeSection.LinkEN.DbValue = rsRow("LinkEN")
            HomeSection.BootStrapIcon.DbValue = rsRow("BootStrapIcon")
            HomeSection.Sort_AR.DbValue = rsRow("Sort_AR")
            HomeSection.Sort_EN.DbValue = rsRow("Sort_EN")
            ' The bit columns are stored as the strings "1" and "0". For example, a true Show_AR
            ' becomes "1", and a false one becomes "0".
            HomeSection.Show_AR.DbValue = IIf(ew_ConvertToBool(rsRow("Show_AR")), "1", "0")
            HomeSection.Show_EN.DbValue = IIf(ew_ConvertToBool(rsRow("Show_EN")), "1", "0")
            HomeSection.Special_AR.DbValue = IIf(ew_ConvertToBool(rsRow("Special_AR")), "1", "0")
            HomeSection.Special_EN.DbValue = IIf(ew_ConvertToBool(rsRow("Special_EN")), "1", "0")
        End Sub

        '
        ' Load old record
        '
        Public Function LoadOldRecord() As Boolean
            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key is read back from where SetKey stored it on the first visit. An empty key
            ' means no old record.
            If ew_NotEmpty(HomeSection.GetKey("HomeSectionID")) Then
                HomeSection.HomeSectionID.CurrentValue = HomeSection.GetKey("HomeSectionID") ' HomeSectionID
            Else
                bValidKey = False
            End If
            ' Load old recordset
            If bValidKey Then
                ' The same key filter is used as in LoadRow, but this reader is kept in
                ' OldRecordset, not closed here.
                HomeSection.CurrentFilter = HomeSection.KeyFilter
                Dim sSql As String = HomeSection.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                ' A matched row is loaded into the fields. If no row matches, the function still
                ' returns True below, because the key itself was valid.
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                ' With no key, OldRecordset is set to Nothing and the function returns False, so
                ' CopyRecord is False for the post.
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Call Row_Rendering event
            HomeSection.Row_Rendering()
            ' Only add rows get edit values. Each text field's CurrentValue is HTML-encoded into
            ' EditValue.
            If HomeSection.RowType = EW_ROWTYPE_ADD Then ' Add row
                ' Position
                HomeSection.Position.EditCustomAttributes = ""
                HomeSection.Position.EditValue = ew_HtmlEncode(HomeSection.Position.CurrentValue)
                ' Title_AR
                HomeSection.Title_AR.EditCustomAttributes = ""
                HomeSection.Title_AR.EditValue = ew_HtmlEncode(HomeSection.Title_AR.CurrentValue)
                ' Title_EN
                HomeSection.Title_EN.EditCustomAttributes = ""
                HomeSection.Title_EN.EditValue = ew_HtmlEncode(HomeSection.Title_EN.CurrentValue)
                ' Photo
                HomeSection.Photo.EditCustomAttributes = ""
                ' The photo's edit value comes from the stored file name. For example, a copied
                ' row with a file name shows that encoded name, and DBNull shows an empty string.
                If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                    HomeSection.Photo.EditValue = ew_HtmlEncode(HomeSection.Photo.Upload.DbValue)
                Else
                    HomeSection.Photo.EditValue = ""
                End If
                ' Caption_AR
                HomeSection.Caption_AR.EditCustomAttributes = ""
                HomeSection.Caption_AR.EditValue = ew_HtmlEncode(HomeSection.Caption_AR.CurrentValue)
                ' Caption_EN
                HomeSection.Caption_EN.EditCustomAttributes = ""
                HomeSection.Caption_EN.EditValue = ew_HtmlEncode(HomeSection.Caption_EN.CurrentValue)
                ' Description_AR
                HomeSection.Description_AR.EditCustomAttributes = ""
                HomeSection.Description_AR.EditValue = ew_HtmlEncode(HomeSection.Description_AR.CurrentValue)
                ' Description_EN
                HomeSection.Description_EN.EditCustomAttributes = ""
                HomeSection.Description_EN.EditValue = ew_HtmlEncode(HomeSection.Description_EN.CurrentValue)
                ' LinkAR
                HomeSection.LinkAR.EditCustomAttributes = ""
                HomeSection.LinkAR.EditValue = ew_HtmlEncode(HomeSection.LinkAR.CurrentValue)
                ' LinkEN
                HomeSection.LinkEN.EditCustomAttributes = ""
                HomeSection.LinkEN.EditValue = ew_HtmlEncode(HomeSection.LinkEN.CurrentValue)
                ' BootStrapIcon
                HomeSection.BootStrapIcon.EditCustomAttributes = ""
                HomeSection.BootStrapIcon.EditValue = ew_HtmlEncode(HomeSection.BootStrapIcon.CurrentValue)
                ' Sort_AR
                HomeSection.Sort_AR.EditCustomAttributes = ""
                HomeSection.Sort_AR.EditValue = ew_HtmlEncode(HomeSection.Sort_AR.CurrentValue)
                ' Sort_EN
                HomeSection.Sort_EN.EditCustomAttributes = ""
                HomeSection.Sort_EN.EditValue = ew_HtmlEncode(HomeSection.Sort_EN.CurrentValue)
                ' Show_AR, Show_EN, Special_AR, Special_EN (checkboxes use CurrentValue)
                HomeSection.Show_AR.EditCustomAttributes = ""
                ' The four checkbox fields get only attributes cleared. No EditValue is built for
                ' them.
                HomeSection.Show_EN.EditCustomAttributes = ""
                HomeSection.Special_AR.EditCustomAttributes = ""
                HomeSection.Special_EN.EditCustomAttributes = ""
                ' Edit refer script
                HomeSection.Position.HrefValue = ""
                HomeSection.Title_AR.HrefValue = ""
                HomeSection.Title_EN.HrefValue = ""
                HomeSection.Photo.HrefValue = ""
                HomeSection.Caption_AR.HrefValue = ""
                HomeSection.Caption_EN.HrefValue = ""
                HomeSection.Description_AR.HrefValue = ""
                HomeSection.Description_EN.HrefValue = ""
                HomeSection.LinkAR.HrefValue = ""
                HomeSection.LinkEN.HrefValue = ""
                HomeSection.BootStrapIcon.HrefValue = ""
                HomeSection.Sort_AR.HrefValue = ""
                HomeSection.Sort_EN.HrefValue = ""
                HomeSection.Show_AR.HrefValue = ""
                HomeSection.Show_EN.HrefValue = ""
                HomeSection.Special_AR.HrefValue = ""
                HomeSection.Special_EN.HrefValue = ""
            End If
            ' Field titles are set up for add, edit and search rows. For this page that means
            ' every render, since RowType is always add.
            If HomeSection.RowType = EW_ROWTYPE_ADD OrElse HomeSection.RowType = EW_ROWTYPE_EDIT OrElse HomeSection.RowType = EW_ROWTYPE_SEARCH Then ' Add/Edit/Search row
                HomeSection.SetupFieldTitles()
            End If
            ' Call Row Rendered event
            If HomeSection.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs for every row type except aggregate-init.
                HomeSection.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean
            ' Initialize form error message
            gsFormError = ""
            ' Title_AR, LinkAR, Sort_AR and Sort_EN are required. The errors are gathered into
            ' gsFormError, not returned one at a time.
            If ew_Empty(HomeSection.Title_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & HomeSection.Title_AR.FldCaption)
            End If
            If ew_Empty(HomeSection.LinkAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & HomeSection.LinkAR.FldCaption)
            End If
            If ew_Empty(HomeSection.Sort_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & HomeSection.Sort_AR.FldCaption)
            End If
            ' The integer check runs even when the field is empty, so an empty sort field can add
            ' a second message. A value such as "abc" adds only FldErrMsg.
            If Not ew_CheckInteger(HomeSection.Sort_AR.FormValue) Then
                ew_AddMessage(gsFormError, HomeSection.Sort_AR.FldErrMsg)
            End If
            If ew_Empty(HomeSection.Sort_EN.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & HomeSection.Sort_EN.FldCaption)
            End If
            If Not ew_CheckInteger(HomeSection.Sort_EN.FormValue) Then
                ew_AddMessage(gsFormError, HomeSection.Sort_EN.FldErrMsg)
            End If
            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)
            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because of AndAlso, Form_CustomValidate runs only when the built-in checks passed.
            ' Otherwise sFormCustomError stays empty and the line below adds nothing.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return ValidateForm
        End Function

        '
        ' Add record
        '
        Public Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            ' Builds a column-to-value dictionary with SetDbValue, passes it to Row_Inserting,
            ' saves any new photo, and inserts the record. It returns True only if all of these
            ' succeed.
            Dim bInsertRow As Boolean = False
            Dim rsIns As OrderedDictionary
            Dim sUploadFolder As String = ""
            ' The third argument to SetDbValue differs by field: an empty string for Title_AR and
            ' LinkAR, 0 for the sort fields, False for the flags, and DBNull for the rest. The
            ' flags are first converted to booleans.
            rsIns = New OrderedDictionary()
            Try
                ' Field Position
                HomeSection.Position.SetDbValue(rsIns, HomeSection.Position.CurrentValue, DBNull.Value, False)
                ' Field Title_AR
                HomeSection.Title_AR.SetDbValue(rsIns, HomeSection.Title_AR.CurrentValue, "", False)
                ' Field Title_EN
                HomeSection.Title_EN.SetDbValue(rsIns, HomeSection.Title_EN.CurrentValue, DBNull.Value, False)
                ' Field Photo: 1 = keep (the copied file name), 2 = remove, 3 = replace
                Select Case HomeSection.Photo.Upload.Action
                    ' Action "2" stores NULL for the photo. "3" picks a new file name in the
                    ' upload folder, or NULL if no file came. Any other action stores the name
                    ' already in Upload.DbValue, such as a copied file name.
                    Case "2"
                        rsIns("Photo") = DBNull.Value
                    Case "3"
                        If IsDBNull(HomeSection.Photo.Upload.Value) Then
                            rsIns("Photo") = DBNull.Value
                        Else
                            ' sUploadFolder is set only in this branch. The save step after
                            ' Row_Inserting checks it to decide whether there is a file to write.
                            sUploadFolder = ew_UploadPathEx(True, EW_UPLOAD_DEST_PATH)
                            rsIns("Photo") = ew_UploadFileNameEx(sUploadFolder, HomeSection.Photo.Upload.FileName)
                        End If
                    Case Else
                        HomeSection.Photo.SetDbValue(rsIns, HomeSection.Photo.Upload.DbValue, DBNull.Value, False)
                End Select
                ' Field Caption_AR
                HomeSection.Caption_AR.SetDbValue(rsIns, HomeSection.Caption_AR.CurrentValue, DBNull.Value, False)
                ' Field Caption_EN
                HomeSection.Caption_EN.SetDbValue(rsIns, HomeSection.Caption_EN.CurrentValue, DBNull.Value, False)
                ' Field Description_AR
                HomeSection.Description_AR.SetDbValue(rsIns, HomeSection.Description_AR.CurrentValue, DBNull.Value, False)
                ' Field Description_EN
                HomeSection.Description_EN.SetDbValue(rsIns, HomeSection.Description_EN.CurrentValue, DBNull.Value, False)
                ' Field LinkAR
                HomeSection.LinkAR.SetDbValue(rsIns, HomeSection.LinkAR.CurrentValue, "", False)
                ' Field LinkEN
                HomeSection.LinkEN.SetDbValue(rsIns, HomeSection.LinkEN.CurrentValue, DBNull.Value, False)
                ' Field BootStrapIcon
                HomeSection.BootStrapIcon.SetDbValue(rsIns, HomeSection.BootStrapIcon.CurrentValue, DBNull.Value, False)
                ' Field Sort_AR
                HomeSection.Sort_AR.SetDbValue(rsIns, HomeSection.Sort_AR.CurrentValue, 0, False)
                ' Field Sort_EN
                HomeSection.Sort_EN.SetDbValue(rsIns, HomeSection.Sort_EN.CurrentValue, 0, False)
                ' Field Show_AR
                HomeSection.Show_AR.SetDbValue(rsIns, ew_ConvertToBool(HomeSection.Show_AR.CurrentValue), False, False)
                ' Field Show_EN
                HomeSection.Show_EN.SetDbValue(rsIns, ew_ConvertToBool(HomeSection.Show_EN.CurrentValue), False, False)
                ' Field Special_AR
                HomeSection.Special_AR.SetDbValue(rsIns, ew_ConvertToBool(HomeSection.Special_AR.CurrentValue), False, False)
                ' Field Special_EN
                HomeSection.Special_EN.SetDbValue(rsIns, ew_ConvertToBool(HomeSection.Special_EN.CurrentValue), False, False)
            Catch ex As Exception
                ' An error while building the values stops the add before any hook, file save or
                ' insert, and its text becomes the failure message.
                FailureMessage = ex.Message
                Return False
            End Try
            ' Call Row Inserting event
            If HomeSection.Row_Inserting(RsOld, rsIns) Then
                ' Save the new photo, then insert
                Try
                    ' The file is written under the chosen name before Insert. Both steps share
                    ' one Try, so an exception from either becomes FailureMessage and a False
                    ' result.
                    If sUploadFolder <> "" AndAlso ew_NotEmpty(rsIns("Photo")) Then
                        HomeSection.Photo.Upload.SaveToFile(sUploadFolder, Convert.ToString(rsIns("Photo")), True)
                    End If
                    HomeSection.Insert(rsIns)
                    bInsertRow = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    bInsertRow = False
                End Try
            Else
                ' A cancel message set by Row_Inserting is shown once and then cleared. Without
                ' one, the generic InsertCancelled phrase is used.
                If HomeSection.CancelMessage <> "" Then
                    FailureMessage = HomeSection.CancelMessage
                    HomeSection.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                bInsertRow = False
            End If
            If bInsertRow Then
                ' Get insert id if necessary
                HomeSection.HomeSectionID.DbValue = Conn.GetLastInsertId()
                rsIns("HomeSectionID") = HomeSection.HomeSectionID.DbValue
                ' Call Row Inserted event
                HomeSection.Row_Inserted(RsOld, rsIns)
            End If
            ' False covers a build error, a cancelled Row_Inserting, and a failed save or insert.
            ' In each case FailureMessage has been set.
            Return bInsertRow
        End Function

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
        ' Type = ""|success|failure
        Public Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Render event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Return error message in CustomError
            Return True
        End Function
    End Class
End Class
